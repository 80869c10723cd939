Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail


Partial Class RequisitionAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills Datagrid2 with records of the module stored in
    ''' Session("RequisitionAssociationSearchEAModule") that match
    ''' Session("RequisitionAssociationSearchCriteria"). Each module branch checks Read permission
    ''' and sets four columns aliased C1 to C4, four localized header texts and a default sort. One
    ''' EAGet call then fetches the rows, the grid columns are built in code, the count and page
    ''' labels are set, and the saved highlight is reapplied.
    ''' </summary>
    Public Sub BindData2()

        ' With tracing off, any runtime error jumps to L0, which ends the method silently and
        ' leaves the grid partly updated.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim MyADO As ADODB.Recordset, MyCMD As Object
        Dim myCriteriaDisplayString As String
        Dim SQLstmtDataGrid2 As String
        Dim DisplayString As String
        Dim ModuleName As String

        Dim maxrows As Object
        Dim SortColumn1Text As String
        Dim SortColumn2Text As String
        Dim SortColumn3Text As String
        Dim SortColumn4Text As String
        Dim SortStatement As Object

        MyADO = New ADODB.Recordset

        'Get criteria
        If IsNothing(Session("RequisitionAssociationSearchCriteria")) = False Then
            myCriteriaDisplayString = CType(Session("RequisitionAssociationSearchCriteria"), String)
        Else
            myCriteriaDisplayString = "1=2"
            Me.NumFoundLabel2.Text = ""
            Me.PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        ' Without a stored module, the grid is hidden the same way and the method returns.
        If IsNothing(Session("RequisitionAssociationSearchEAModule")) = True Then
            myCriteriaDisplayString = "1=2"
            Me.NumFoundLabel2.Text = ""
            Me.PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        maxrows = Session("MaxRows")

        ModuleName = CType(Session("RequisitionAssociationSearchEAModule"), String)

        Dim eavalue As Object

        'incident
        If ModuleName = "Incident" Then
            ' Incident checks Read on itself. The login ID is passed with single quotes doubled.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            ' ModuleName + "ID" gives "IncidentID as C1, ...". Every branch aliases its columns to
            ' C1..C4, so the grid columns built below work for every module.
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            SortColumn1Text = Application.Item(Session("Language") & " IncidentID")
            SortColumn2Text = Application.Item(Session("Language") & " Summary")
            SortColumn3Text = Application.Item(Session("Language") & " ContactID")
            SortColumn4Text = Application.Item(Session("Language") & " Status")
            SortStatement = "IncidentID Desc"
            ' The user's clause is wrapped before the extra condition. "a or b" becomes "(a or b)
            ' And IncidentID > 0", so an OR in the user's text cannot bypass the ID filter.
            myCriteriaDisplayString = "(" & myCriteriaDisplayString & ")" & " And IncidentID > 0"
        End If

        'Problem
        If ModuleName = "Problem" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ProblemID")
            SortColumn2Text = Application.Item(Session("Language") & " Summary")
            SortColumn3Text = Application.Item(Session("Language") & " ContactID")
            SortColumn4Text = Application.Item(Session("Language") & " Status")
            SortStatement = "ProblemID Desc"
        End If

        'Known Error
        If ModuleName = "KnownError" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            SortColumn1Text = Application.Item(Session("Language") & " KnownErrorID")
            SortColumn2Text = Application.Item(Session("Language") & " Summary")
            SortColumn3Text = Application.Item(Session("Language") & " ContactID")
            ' This one header is the literal "Status" and is not looked up in Application, so it
            ' is not translated.
            SortColumn4Text = "Status"
            SortStatement = "KnownErrorID Desc"
        End If

        'Asset
        If ModuleName = "Asset" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            SortColumn1Text = Application.Item(Session("Language") & " AssetID")
            SortColumn2Text = Application.Item(Session("Language") & " Asset Name")
            SortColumn3Text = Application.Item(Session("Language") & " Asset")
            SortColumn4Text = Application.Item(Session("Language") & " Owner")
            SortStatement = "AssetID Desc"
            myCriteriaDisplayString = "(" & myCriteriaDisplayString & ")" & " And AssetID > 0"
        End If

        'Component
        If ModuleName = "Component" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ComponentID")
            SortColumn2Text = Application.Item(Session("Language") & " Component")
            SortColumn3Text = Application.Item(Session("Language") & " Name")
            SortColumn4Text = Application.Item(Session("Language") & " Status")
            SortStatement = "ComponentID Desc"
            myCriteriaDisplayString = "(" & myCriteriaDisplayString & ")" & " And ComponentID > 0"
        End If

        'Change
        If ModuleName = "Change" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ChangeID")
            SortColumn2Text = Application.Item(Session("Language") & " Status")
            SortColumn3Text = Application.Item(Session("Language") & " ContactID")
            SortColumn4Text = Application.Item(Session("Language") & " Summary")
            SortStatement = "ChangeID Desc"
            myCriteriaDisplayString = "(" & myCriteriaDisplayString & ")" & " And ChangeID > 0"
        End If

        'Task
        If ModuleName = "Task" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            SortColumn1Text = Application.Item(Session("Language") & " TaskID")
            SortColumn2Text = Application.Item(Session("Language") & " Status")
            SortColumn3Text = Application.Item(Session("Language") & " ContactID")
            SortColumn4Text = Application.Item(Session("Language") & " Summary")
            SortStatement = "TaskID Desc"
            myCriteriaDisplayString = "(" & myCriteriaDisplayString & ")" & " And TaskID > 0"
        End If

        'Contact
        If ModuleName = "Contact" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " ContactID")
            SortColumn3Text = Application.Item(Session("Language") & " Firstname")
            SortColumn4Text = Application.Item(Session("Language") & " LastName")
            SortStatement = "ContactID Asc"
        End If

        'Company
        If ModuleName = "Company" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " CompanyName")
            SortColumn3Text = Application.Item(Session("Language") & " City")
            SortColumn4Text = Application.Item(Session("Language") & " State/Prov")
            SortStatement = "CompanyName Asc"
        End If

        'Purchase Order
        If ModuleName = "PurchaseOrder" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Requisition Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " PurchaseOrder")
            SortColumn3Text = Application.Item(Session("Language") & " Status")
            SortColumn4Text = Application.Item(Session("Language") & " Supplier")
            SortStatement = "PurchaseOrder Desc"
        End If

        'KnowledgeBase
        If ModuleName = "KnowledgeBase" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Summary")
            SortColumn3Text = Application.Item(Session("Language") & " Status")
            SortColumn4Text = Application.Item(Session("Language") & " Description")
            SortStatement = "KBID Desc"
        End If

        'White Board
        If ModuleName = "WhiteBoard" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Posting Date")
            SortColumn3Text = Application.Item(Session("Language") & " Status")
            SortColumn4Text = Application.Item(Session("Language") & " Message")
            SortStatement = "WhiteBoardID Desc"
        End If

        'SLA
        If ModuleName = "SLA" Then
            SQLstmtDataGrid2 = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " SLAName")
            SortColumn3Text = Application.Item(Session("Language") & " Enabled")
            SortColumn4Text = Application.Item(Session("Language") & " SLA Module")
            SortStatement = "SLAID Asc"
        End If

        'Incident Worklog
        If ModuleName = "IncidentWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Worklog Date")
            SortColumn3Text = Application.Item(Session("Language") & " Agent")
            SortColumn4Text = Application.Item(Session("Language") & " Comments")
            SortStatement = "WorkLogID Desc"
        End If

        'Task Worklog
        If ModuleName = "TaskWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Worklog Date")
            SortColumn3Text = Application.Item(Session("Language") & " Agent")
            SortColumn4Text = Application.Item(Session("Language") & " Comments")
            SortStatement = "TaskWorkLogID Desc"
        End If

        'Change Worklog
        If ModuleName = "ChangeWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " WorkLogDate")
            SortColumn3Text = Application.Item(Session("Language") & " Agent")
            SortColumn4Text = Application.Item(Session("Language") & " Comments")
            SortStatement = "ChangeWorkLogID Desc"
        End If

        'Problem Worklog
        If ModuleName = "ProblemWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " WorkLogDate")
            SortColumn3Text = Application.Item(Session("Language") & " Agent")
            SortColumn4Text = Application.Item(Session("Language") & " Comments")
            SortStatement = "ProblemWorklogID Desc"
        End If

        'Known Error Worklog
        If ModuleName = "KnownErrorWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " WorkLogDate")
            SortColumn3Text = Application.Item(Session("Language") & " Agent")
            SortColumn4Text = Application.Item(Session("Language") & " Comments")
            SortStatement = "KnownErrorWorklogID Desc"
        End If

        'Survey
        If ModuleName = "Survey" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Survey Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " SurveyName")
            SortColumn3Text = Application.Item(Session("Language") & " Status")
            SortColumn4Text = Application.Item(Session("Language") & " Module")
            SortStatement = "SurveyID Asc"
        End If

        'Site
        If ModuleName = "Site" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Parent Company")
            SortColumn4Text = Application.Item(Session("Language") & " BusinessUnitName")
            SortStatement = "SiteName Asc"
        End If

        'Business Unit
        If ModuleName = "BusinessUnit" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Parent Company")
            SortColumn4Text = Application.Item(Session("Language") & " Street Address")
            SortStatement = "BusinessUnitName Asc"
        End If

        'Organization
        If ModuleName = "Organization" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Parent Company")
            SortColumn4Text = Application.Item(Session("Language") & " BusinessUnitName")
            SortStatement = "OrganizationName Asc"
        End If

        'Department
        If ModuleName = "Department" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Parent Company")
            SortColumn4Text = Application.Item(Session("Language") & " Parent Business Unt")
            SortStatement = "DepartmentName Asc"
        End If

        'Project 
        If ModuleName = "Project" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Project Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Type")
            SortColumn4Text = Application.Item(Session("Language") & " Status")
            SortStatement = ModuleName + "Name" + " Asc"
        End If

        'Software
        If ModuleName = "Software" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RequisitionAssociationSearchEAModule")
                Exit Sub
            End If
            SQLstmtDataGrid2 = ModuleName + "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            SortColumn1Text = Application.Item(Session("Language") & " ID")
            SortColumn2Text = Application.Item(Session("Language") & " Name")
            SortColumn3Text = Application.Item(Session("Language") & " Description")
            SortColumn4Text = Application.Item(Session("Language") & " Publisher")
            SortStatement = ModuleName + "Name" + " Asc"
        End If

        ' No branch matched, so SQLstmtDataGrid2 is still Nothing, which VB treats as equal to "".
        ' The method returns without touching the grid or the labels.
        If SQLstmtDataGrid2 = "" Then
            Exit Sub
        End If

        ' EAGet is called with the module name, the C1..C4 column list, the combined criteria,
        ' Session("MaxRows"), the branch's sort, and the caller's login type, login ID and session
        ' ID.
        If Trim(ModuleName).Length <> 0 Then

            'Create the EAGet object
            MyCMD = CreateObject("EasyAccess.biz")

            'Get Recordset
            MyADO = MyCMD.EAGet(ModuleName, SQLstmtDataGrid2, myCriteriaDisplayString, Session("MaxRows"), SortStatement, Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Get count
            Dim maxCount As Object
            ' The fetched recordset's RecordCount becomes the "of N" total in the count label.
            maxCount = MyADO.RecordCount

            ' This OleDbDataAdapter.Fill overload copies the ADO recordset into a DataTable named
            ' "Results", which is the Tables(0) bound below.
            Dim MyDA As New System.Data.OleDb.OleDbDataAdapter
            Dim MyDS As New System.Data.DataSet
            MyDA.Fill(MyDS, MyADO, "Results")


            'Create DataSource for DataGrid
            Datagrid2.Columns.Clear()

            ' The columns are created in code, so they are cleared and rebuilt on every bind.
            ' DataKeyField "C1" puts each row's key column in DataKeys. The key column is a
            ' ButtonColumn, so clicking it raises the grid command "C1_Click".
            Datagrid2.DataKeyField = "C1"
            Dim ModuleNameIDColumn As New ButtonColumn()
            ModuleNameIDColumn.HeaderText = SortColumn1Text
            ModuleNameIDColumn.DataTextField = "C1"
            ModuleNameIDColumn.CommandName = "C1_Click"
            ModuleNameIDColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(ModuleNameIDColumn)

            ' The other three columns bind C2 to C4. Their headers come from the branch's
            ' SortColumn texts, which are used here only as header captions.
            Dim ModuleNameSummaryNameColumn As New Web.UI.WebControls.BoundColumn()
            ModuleNameSummaryNameColumn.HeaderText = SortColumn2Text
            ModuleNameSummaryNameColumn.DataField = "C2"
            Datagrid2.Columns.Add(ModuleNameSummaryNameColumn)

            Dim ModuleNameContactIDColumn As New Web.UI.WebControls.BoundColumn()
            ModuleNameContactIDColumn.HeaderText = SortColumn3Text
            ModuleNameContactIDColumn.DataField = "C3"
            Datagrid2.Columns.Add(ModuleNameContactIDColumn)

            Dim ModuleNameStatusColumn As New Web.UI.WebControls.BoundColumn()
            ModuleNameStatusColumn.HeaderText = SortColumn4Text
            ModuleNameStatusColumn.DataField = "C4"
            Datagrid2.Columns.Add(ModuleNameStatusColumn)

            ' Binding the first DataTable applies the grid's own paging to the rows EAGet
            ' returned.
            Datagrid2.DataSource = MyDS.Tables(0)
            Datagrid2.DataBind()

            Dim myFirstItem As Integer
            Dim myLastItem As Integer


            ' With no rows, the grid and page label are hidden. A stored criteria starting with
            ' "1=2" (an invalid search) leaves the count label empty. Otherwise the label reads
            ' "No <Module> Records found that meet this criteria".
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                Datagrid2.Visible = False
                If Left(Session("RequisitionAssociationSearchCriteria"), 3) = "1=2" Then
                    Me.NumFoundLabel2.Text = ""
                Else
                    Me.NumFoundLabel2.Text = Application.Item(Session("Language") & " No") & " " & ModuleName & Application.Item(Session("Language") & " Records found that meet this criteria")
                    Me.NumFoundLabel2.ForeColor = System.Drawing.Color.White
                End If
            Else
                ' CurrentPageIndex starts at 0, so 1 is added. PageCount comes from the grid's
                ' paging over the bound rows.
                Me.PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (Datagrid2.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " of") & " " & Datagrid2.PageCount
                Me.PageLabel2.Visible = True
                Me.PageLabel2.ForeColor = System.Drawing.Color.White
                Datagrid2.Visible = True

                ' The range assumes 20 rows per page, so this number must match the grid's page
                ' size. For example, page index 2 with 15 rows shown gives "Displaying 41 - 55 of
                ' N".
                myFirstItem = (Datagrid2.CurrentPageIndex * 20) + 1
                myLastItem = myFirstItem + Datagrid2.Items.Count - 1

                Me.NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & myFirstItem & " - " & myLastItem & " " & Application.Item(Session("Language") & " of") & " " & maxCount
                Me.NumFoundLabel2.ForeColor = System.Drawing.Color.White
            End If

            ' Only the adapter is disposed. MyCMD is released on the line below.
            MyDA.Dispose()

            'kill eaget object
            MyCMD = Nothing

        End If

        ' The stored value is a row position on the current page, not a record ID. It is applied
        ' only when it lies between 0 and Items.Count - 1. A non-numeric value makes CInt raise an
        ' error, which goes to L0 when tracing is off.
        If IsNothing(Session("RequisitionHighlightedModuleAssociationID")) = False AndAlso CInt(Session("RequisitionHighlightedModuleAssociationID")) >= 0 AndAlso CInt(Session("RequisitionHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
            Datagrid2.SelectedIndex = Session("RequisitionHighlightedModuleAssociationID")
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

' Target of the error jump. The method just ends, with no message.
L0:

    End Sub
End Class
