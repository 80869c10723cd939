Imports ADODB
Imports System.Data.OleDb
Imports System.Web.UI.WebControls


Partial Class TaskAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Datagrid2 with rows from the module named in Session("TaskAssociationSearchEAModule"),
    ''' filtered by Session("TaskAssociationSearchCriteria"). Each module branch checks read
    ''' permission and picks four fields aliased C1 to C4, their localized headers and a sort order.
    ''' The recordset from EAGet is then copied into a DataSet and bound to a grid whose columns are
    ''' rebuilt on every call. Finally it updates the paging and count labels, restores the page
    ''' index and highlights the stored row.
    ''' </summary>
    Sub BindData2()

        ' These hold the localized header texts for grid columns C1 to C4. Each module branch
        ' reuses them for its own fields, for example Asset puts "Owner" in Stat.
        Dim IncID, Sum, ContID, Stat As String

        If Session("Tracing") = "False" Then
            ' The errhandler label at the end has no statements, so any runtime error simply ends
            ' the method. The grid and labels keep whatever state was set before the failure.
            On Error GoTo errhandler
        End If



        Dim sqlString, fieldnameString, TableName As String
        Dim CritString, SortString
        Dim obj 'as object
        Dim rs As New ADODB.Recordset
        sqlString = ""

        Dim CriteriaString As String
        ' Without stored criteria (no search run yet), the result area is cleared and hidden and
        ' nothing is queried.
        If Not IsNothing(Session("TaskAssociationSearchCriteria")) Then
            CriteriaString = CStr(Session("TaskAssociationSearchCriteria"))
        Else
            CriteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If
        Dim MaxRowsSession 'as object
        ' The module name is also required; without it the result area is hidden in the same way.
        If IsNothing(Session("TaskAssociationSearchEAModule")) Then
            CriteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        MaxRowsSession = Session("MaxRows")

        TableName = CStr(Session("TaskAssociationSearchEAModule"))

        Dim RowCount 'as object

        If TableName = "Incident" Then
            ' Single quotes in the login ID are doubled, the usual escaping for a value placed
            ' inside a SQL string literal. A failed check shows a message and removes the stored
            ' module, so later binds stop at the missing-module check above.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            ' Every branch aliases its fields to C1 to C4 so the same four grid columns and the
            ' DataKeyField "C1" work for any module.
            fieldnameString = TableName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " IncidentID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " ContactID")
            Stat = Application.Item(Session("Language") & " Status")
            ' This sort is passed to EAGet. Descending ID puts the newest records first.
            SortString = "IncidentID Desc"
            ' The user's criteria are parenthesized before the extra condition is added, so an Or
            ' inside them cannot bypass it. For example, "Status='Open' Or Status='New'" becomes
            ' "(Status='Open' Or Status='New') And IncidentID > 0".
            CriteriaString = "(" & CriteriaString & ") And IncidentID > 0"

        End If

        If TableName = "Problem" Then
            ' Problem rows are gated by read rights on the Incident module rather than a right of
            ' their own. KnownError, KnowledgeBase and the Incident-side work logs below do the
            ' same.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            ' Problem, KnownError and the work-log and directory modules add no "> 0" condition,
            ' so the stored criteria are used unchanged.
            fieldnameString = TableName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " ProblemID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " ContactID")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "ProblemID Desc"

        End If

        If TableName = "KnownError" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " KnownErrorID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " ContactID")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "KnownErrorID Desc"
        End If

        If TableName = "Asset" Then
            ' Asset is checked against its own right; Component and Software further down are
            ' checked against Asset.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            IncID = Application.Item(Session("Language") & " AssetID")
            Sum = Application.Item(Session("Language") & " Asset Name")
            ContID = Application.Item(Session("Language") & " Asset")
            Stat = Application.Item(Session("Language") & " Owner")
            SortString = "AssetID Desc"
            ' Same parenthesized wrapping as Incident, keyed on AssetID.
            CriteriaString = "(" & CriteriaString & ") And AssetID > 0"
        End If

        If TableName = "Component" Then
            ' Component has its own table and fields but uses the Asset module's permission.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            ' The C2 and C3 headers are Component and Name, matching the Component and
            ' ComponentName fields.
            fieldnameString = TableName & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " ComponentID")
            Sum = Application.Item(Session("Language") & " Component")
            ContID = Application.Item(Session("Language") & " Name")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "ComponentID Desc"
            CriteriaString = "(" & CriteriaString & ") And ComponentID > 0"
        End If
        If TableName = "Change" Then
            ' Change is checked directly; Task and the Change and Task work logs are checked
            ' against Change.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " ChangeID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " ContactID")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "ChangeID Desc"
            ' Wrapped as in the Incident branch, so user criteria cannot override the ChangeID
            ' condition.
            CriteriaString = "(" & CriteriaString & ") And ChangeID > 0"
        End If
        If TableName = "Task" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " TaskID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " ContactID")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "TaskID Desc"
            ' The Task branch uses the same wrapping, keyed on TaskID.
            CriteriaString = "(" & CriteriaString & ") And TaskID > 0"
        End If

        If TableName = "Contact" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            ' Contact uses the Contact_ID column as the key in C1 and shows ContactID as ordinary
            ' data in C2.
            fieldnameString = TableName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " ContactID")
            ContID = Application.Item(Session("Language") & " Firstname")
            Stat = Application.Item(Session("Language") & " LastName")
            ' Contacts and the directory modules below sort ascending by name or ID instead of
            ' newest first.
            SortString = "ContactID Asc"
        End If

        If TableName = "Company" Then
            ' Company, Site, BusinessUnit, Organization and Department all require Contact read
            ' rights.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " CompanyName")
            ContID = Application.Item(Session("Language") & " City")
            Stat = Application.Item(Session("Language") & " State/Prov")
            SortString = "CompanyName Asc"
        End If
        If TableName = "PurchaseOrder" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " PurchaseOrder")
            ContID = Application.Item(Session("Language") & " Status")
            Stat = Application.Item(Session("Language") & " Supplier")
            SortString = "PurchaseOrder Desc"
        End If
        If TableName = "KnowledgeBase" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If


            ' KnowledgeBase field names carry a KB prefix instead of the table name, so the list
            ' is written out rather than built from TableName.
            fieldnameString = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Summary")
            ContID = Application.Item(Session("Language") & " Status")
            Stat = Application.Item(Session("Language") & " Description")
            SortString = "KBID Desc"
        End If
        If TableName = "WhiteBoard" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            ' The WhiteBoard key field is named directly as WhiteBoardID.
            fieldnameString = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Posting Date")
            ContID = Application.Item(Session("Language") & " Status")
            Stat = Application.Item(Session("Language") & " Message")
            SortString = "WhiteBoardID Desc"
        End If

        'this was added for SLA
        If TableName = "SLA" Then
            ' The SLA branch has no permission check, so any user who reaches this method can list
            ' SLA rows.
            fieldnameString = TableName & "ID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " SLAName")
            ContID = Application.Item(Session("Language") & " Enabled")
            Stat = Application.Item(Session("Language") & " SLA Module")
            SortString = "SLAID Asc"
        End If

        If TableName = "IncidentWorkLog" Then
            ' The Incident work log is gated by Incident rights and keyed on WorkLogID.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Worklog Date")
            ContID = Application.Item(Session("Language") & " Agent")
            Stat = Application.Item(Session("Language") & " Comments")
            SortString = "WorkLogID Desc"
        End If

        If TableName = "TaskWorkLog" Then
            ' Task work logs share the Change module's permission.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Worklog Date")
            ContID = Application.Item(Session("Language") & " Agent")
            Stat = Application.Item(Session("Language") & " Comments")
            SortString = "TaskWorkLogID Desc"
        End If
        If TableName = "ChangeWorkLog" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            IncID = Application.Item(Session("Language") & " ID")
            ' Header keys differ slightly between modules, such as "WorkLogDate" here and "Worklog
            ' Date" above. Each key must exist in the application's text table for a header to
            ' appear.
            Sum = Application.Item(Session("Language") & " WorkLogDate")
            ContID = Application.Item(Session("Language") & " Agent")
            Stat = Application.Item(Session("Language") & " Comments")
            SortString = "ChangeWorkLogID Desc"
        End If

        If TableName = "ProblemWorklog" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " WorkLogDate")
            ContID = Application.Item(Session("Language") & " Agent")
            Stat = Application.Item(Session("Language") & " Comments")
            SortString = "ProblemWorklogID Desc"
        End If

        If TableName = "KnownErrorWorklog" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " WorkLogDate")
            ContID = Application.Item(Session("Language") & " Agent")
            Stat = Application.Item(Session("Language") & " Comments")
            SortString = "KnownErrorWorklogID Desc"
        End If
        If TableName = "Survey" Then
            ' Survey is checked against its own right.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", TableName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Survey Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " SurveyName")
            ContID = Application.Item(Session("Language") & " Status")
            Stat = Application.Item(Session("Language") & " Module")
            SortString = "SurveyID Asc"
        End If

        If TableName = "Site" Then
            ' Site lists its parent company and business unit as columns C3 and C4.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Parent Company")
            Stat = Application.Item(Session("Language") & " BusinessUnitName")
            SortString = "SiteName Asc"
        End If

        If TableName = "BusinessUnit" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Parent Company")
            Stat = Application.Item(Session("Language") & " Street Address")
            SortString = "BusinessUnitName Asc"
        End If

        If TableName = "Organization" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Parent Company")
            Stat = Application.Item(Session("Language") & " BusinessUnitName")
            SortString = "OrganizationName Asc"
        End If

        If TableName = "Department" Then
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Parent Company")
            Stat = Application.Item(Session("Language") & " Parent Business Unt")
            SortString = "DepartmentName Asc"
        End If

        If TableName = "Project" Then
            ' Project is checked against its own Project right.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Project") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Type")
            Stat = Application.Item(Session("Language") & " Status")
            SortString = "ProjectName Asc"
        End If

        If TableName = "Software" Then
            ' Software reuses the Asset module's permission.
            If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("TaskAssociationSearchEAModule")
                Exit Sub
            End If

            fieldnameString = TableName & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            IncID = Application.Item(Session("Language") & " ID")
            Sum = Application.Item(Session("Language") & " Name")
            ContID = Application.Item(Session("Language") & " Description")
            Stat = Application.Item(Session("Language") & " Publisher")
            SortString = "SoftwareName Asc"
        End If

        ' A module name matching no branch leaves fieldnameString as Nothing, which VB treats as
        ' equal to "". The method then returns without querying, and the grid keeps its previous
        ' contents.
        If fieldnameString = "" Then
            Exit Sub
        End If


        ' TableName cannot be blank here, because fieldnameString is only set when a named branch
        ' matched.
        If Trim(TableName).Length = 0 Then

        Else

            obj = CreateObject("EasyAccess.biz")

            ' The business object receives the table, aliased field list, wrapped criteria, row
            ' limit from Session("MaxRows"), sort, and the caller's login type, ID and session ID.
            ' The result is assigned to an ADODB Recordset.
            rs = obj.EAGet(TableName, fieldnameString, CriteriaString, Session("MaxRows"), SortString, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The total found is read before the recordset is copied, and is later shown as the
            ' "Of" figure in the count label.
            RowCount = rs.RecordCount

            Dim MyDataAdapter As New System.Data.OleDb.OleDbDataAdapter

            Dim MyDataSet As New DataSet


            ' This OleDbDataAdapter.Fill overload copies an ADO Recordset into a DataTable named
            ' "Results", which becomes Tables(0).
            MyDataAdapter.Fill(MyDataSet, rs, "Results")
            ' Columns are cleared and rebuilt on each bind, so a different module's headers never
            ' mix with the previous ones.
            Datagrid2.Columns.Clear()
            ' DataKeys then hold each row's C1 value, the record ID, for the selected-row
            ' handlers.
            Datagrid2.DataKeyField = "C1"

            Dim myButtonColumn As New ButtonColumn

            Dim myBoundColumn As New BoundColumn

            Dim myBoundColumn2 As New BoundColumn

            Dim myBoundColumn3 As New BoundColumn

            myButtonColumn.HeaderText = IncID
            myButtonColumn.DataTextField = "C1"
            ' Clicking an ID raises the grid's item command with the name "C1_Click", which is how
            ' a row is chosen for association.
            myButtonColumn.CommandName = "C1_Click"
            myButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(myButtonColumn)

            myBoundColumn.HeaderText = Sum
            myBoundColumn.DataField = "C2"
            Datagrid2.Columns.Add(myBoundColumn)

            myBoundColumn2.HeaderText = ContID
            myBoundColumn2.DataField = "C3"
            Datagrid2.Columns.Add(myBoundColumn2)

            myBoundColumn3.HeaderText = Stat
            myBoundColumn3.DataField = "C4"
            Datagrid2.Columns.Add(myBoundColumn3)

            ' The grid's own paging, configured outside this method, decides which of the returned
            ' rows appear on the current page.
            Datagrid2.DataSource = MyDataSet.Tables(0)
            Datagrid2.DataBind()
            Dim StartRecord, EndRecord As Integer
            ' Zero items means the query returned nothing for this page.
            If Datagrid2.Items.Count = 0 Then


                PageLabel2.Visible = False
                Datagrid2.Visible = False
                ' The "no records" text is suppressed when Session("gbl_SearchCriteriaString")
                ' begins with "1=2", the no-match marker.
                If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then

                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application.Item(Session("Language") & " No Records found that meet this criteria")
                    NumFoundLabel2.ForeColor = System.Drawing.Color.White
                End If
            Else
                ' Pages are shown one-based, for example "Viewing Page 3 Of 3" when
                ' CurrentPageIndex is 2 and PageCount is 3.
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = System.Drawing.Color.White
                Datagrid2.Visible = True
                ' The range assumes 20 rows per page. For page index 2, StartRecord is 3*20-19 =
                ' 41; with 5 items on that page, EndRecord is 41+5-1 = 45.
                StartRecord = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19
                EndRecord = StartRecord + Datagrid2.Items.Count - 1


                ' The label reads, for example, "Displaying 41-45 Of 45", using RowCount from the
                ' recordset rather than the grid.
                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & StartRecord & "-" & EndRecord & " " & Application.Item(Session("Language") & " Of") & " " & RowCount
                NumFoundLabel2.ForeColor = System.Drawing.Color.White
            End If
            MyDataAdapter.Dispose()
            obj = Nothing
        End If

        If Not IsNothing(Session("TaskAssociationsDatagrid2PageIndex")) Then
            ' This restores the page index kept in the session; Search_Click resets it to "0" for
            ' each new search.
            Datagrid2.CurrentPageIndex = CType(Session("TaskAssociationsDatagrid2PageIndex"), Integer)
        End If

        If Not IsNothing(Session("TaskHighlightedModuleAssociationID")) Then
            ' The stored value is used as a row index on the current page. The selected row is
            ' shaded gray with white text.
            Datagrid2.SelectedIndex = CType(Session("TaskHighlightedModuleAssociationID"), Integer)
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        Exit Sub
errhandler:

    End Sub


End Class
