Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class SLAAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Datagrid2 with items that can be associated. It reads the criteria and the module from
    ''' the session, checks read permission, picks four source columns aliased C1 to C4, and fetches
    ''' rows through EAGet. It then copies the ADO rows into a DataSet, binds them, sets the paging
    ''' labels and reapplies any highlighted row.
    ''' </summary>
    Public Sub BindData2()
        ' Errors are trapped only when tracing is off. A trapped error jumps to PageError at the
        ' end, which does nothing, so the grid stays as it was.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        Dim RS As ADODB.Recordset = New ADODB.Recordset
        Dim bizObject As Object
        Dim MaxRows As Object
        Dim TempSearchCriteria As String
        Dim FieldList As String
        Dim col1header As String
        Dim col2header As String
        Dim col3header As String
        Dim col4header As String
        Dim SortString As Object

        ''resets the criteria to 1=2, nothing is displayed
        If Not IsNothing(Session("SLAAssociationSearchCriteria")) Then
            ' Search_Click writes this value: "1=1" when nothing was entered, "1=2" when the
            ' criteria is invalid, otherwise the built clause.
            TempSearchCriteria = Session("SLAAssociationSearchCriteria")
        Else
            TempSearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            ' With no criteria stored, the grid and both labels are emptied and hidden, and no
            ' query runs.
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        ''resets the criteria to 1=2, nothing is displayed
        If IsNothing(Session("SLAAssociationSearchEAModule")) Then
            ' Without a stored module there is nothing to query, so the grid is hidden the same
            ' way.
            TempSearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        MaxRows = Session("MaxRows")

        ''picks the module that we are searching on
        Dim [Module] As String
        ' The brackets let Module, a keyword, be used as a variable name. The blocks below each
        ' compare this text exactly, and at most one of them matches.
        [Module] = Session("SLAAssociationSearchEAModule")

        If [Module] = "Incident" Then
            ' Every permission failure below shows a message and removes the stored module. Later
            ' calls then stop at the module check above, and the grid keeps whatever it showed
            ' before.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

                ' Each header is looked up in Application as the session language, a space, then
                ' the label. A missing key returns Nothing, which leaves the header blank.
                col1header = Application.Item(Session("Language") & " IncidentID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " ContactID")
                col4header = Application.Item(Session("Language") & " Status")

                ' Sorting by descending ID puts the newest incidents first.
                SortString = "IncidentID Desc"

                ' The user's clause is wrapped in parentheses before the ID test is added, so an
                ' OR in it stays grouped. For example, "Status='Open' or Status='New'" becomes
                ' "(Status='Open' or Status='New') And IncidentID > 0".
                TempSearchCriteria = "(" & TempSearchCriteria & ") And IncidentID > 0"

            End If
        End If
        '*************************************************************************************************
        If [Module] = "Problem" Then
            ' Problem rows are gated by read permission on the Incident module, not on a Problem
            ' module.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " ProblemID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " ContactID")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "ProblemID Desc"

            End If
        End If
        '*************************************************************************************************
        If [Module] = "KnownError" Then
            ' Known errors are also gated by Incident read permission. Unlike Incident, no ID > 0
            ' condition is added here.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " KnownErrorID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " ContactID")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "KnownErrorID Desc"

            End If
        End If

        If [Module] = "Asset" Then
            ' Asset checks permission on its own module name, like Incident.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"

                col1header = Application.Item(Session("Language") & " AssetID")
                col2header = Application.Item(Session("Language") & " Asset Name")
                col3header = Application.Item(Session("Language") & " Asset")
                col4header = Application.Item(Session("Language") & " Owner")

                SortString = "AssetID Desc"

                ' Only Incident, Asset, Component, Change and Task add an "ID > 0" condition to
                ' the criteria.
                TempSearchCriteria = "(" & TempSearchCriteria & ") And AssetID > 0"

            End If
        End If
        '*************************************************************************************************
        If [Module] = "Component" Then
            ' Components need Asset read permission.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else

                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Component as C2, ComponentName as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " ComponentID")
                col2header = Application.Item(Session("Language") & " Component")
                col3header = Application.Item(Session("Language") & " Name")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "ComponentID Desc"

                TempSearchCriteria = "(" & TempSearchCriteria & ") And ComponentID > 0"
            End If
        End If
        '*************************************************************************************************
        If [Module] = "Change" Then
            ' Change checks read permission on its own name and adds the ChangeID > 0 condition
            ' below.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " ChangeID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " ContactID")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "ChangeID Desc"

                TempSearchCriteria = "(" & TempSearchCriteria & ") And ChangeID > 0"

            End If
        End If
        '*************************************************************************************************
        If [Module] = "Task" Then
            ' Tasks are gated by Change read permission.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " TaskID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " ContactID")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "TaskID Desc"

                TempSearchCriteria = "(" & TempSearchCriteria & ") And TaskID > 0"
            End If
        End If
        '*************************************************************************************************
        If [Module] = "Contact" Then
            ' The ID here is "Contact_ID", built from the module name plus "_ID". It is a separate
            ' column from ContactID, which appears as C2.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " ContactID")
                col3header = Application.Item(Session("Language") & " Firstname")
                col4header = Application.Item(Session("Language") & " LastName")

                ' Contacts sort by ContactID ascending, unlike the descending ID order of the
                ' ticket modules.
                SortString = "ContactID Asc"
            End If
        End If
        '************************
        If [Module] = "Company" Then
            ' Companies, like Site, BusinessUnit, Organization and Department further down, need
            ' Contact read permission.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " CompanyName")
                col3header = Application.Item(Session("Language") & " City")
                col4header = Application.Item(Session("Language") & " State/Prov")

                SortString = "CompanyName Asc"
            End If
        End If
        '*********************************************************************
        If [Module] = "PurchaseOrder" Then
            ' Purchase orders check permission on their own module name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " PurchaseOrder")
                col3header = Application.Item(Session("Language") & " Status")
                col4header = Application.Item(Session("Language") & " Supplier")

                ' The sort is by purchase order value descending, not by the numeric ID.
                SortString = "PurchaseOrder Desc"
            End If
        End If
        '*****************************************************************************
        If [Module] = "KnowledgeBase" Then
            ' The knowledge base is gated by Incident permission. Its field list is fixed text
            ' because its columns use a KB prefix instead of the module name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Summary")
                col3header = Application.Item(Session("Language") & " Status")
                col4header = Application.Item(Session("Language") & " Description")

                SortString = "KBID Desc"
            End If
        End If
        '**********************************************************************************************
        If [Module] = "WhiteBoard" Then
            ' WhiteBoard checks its own permission, and its field list is written out in full.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Posting Date")
                col3header = Application.Item(Session("Language") & " Status")
                col4header = Application.Item(Session("Language") & " Message")

                SortString = "WhiteBoardID Desc"
            End If
        End If
        '**************************code corresponding to sla starts here *********************************************
        If [Module] = "SLA" Then

            'Ok, now we are going to prepare the fieldlist to search through the data columns 
            'The select fields must be separated with Commas
            FieldList = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"

            ' SLA is the only module in this method with no CheckPermissions call, so its rows are
            ' fetched for any user.
            col1header = Application.Item(Session("Language") & " ID")
            col2header = Application.Item(Session("Language") & " SLAName")
            col3header = Application.Item(Session("Language") & " Enabled")
            col4header = Application.Item(Session("Language") & " SLA Module")
            SortString = "SLAID Asc"
        End If

        If [Module] = "IncidentWorkLog" Then
            ' Incident work logs are gated by Incident read permission. The module text must be
            ' exactly "IncidentWorkLog" to reach this block.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Worklog Date")
                col3header = Application.Item(Session("Language") & " Agent")
                col4header = Application.Item(Session("Language") & " Comments")

                SortString = "WorkLogID Desc"

            End If
        End If
        '*************************************************************************************************
        If [Module] = "TaskWorkLog" Then
            ' Task work logs are gated by Change read permission, and their ID column is
            ' TaskWorkLogID.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Worklog Date")
                col3header = Application.Item(Session("Language") & " Agent")
                col4header = Application.Item(Session("Language") & " Comments")

                SortString = "TaskWorkLogID Desc"
            End If
        End If
        '*************************************************************************************************
        If [Module] = "ChangeWorkLog" Then
            ' Change work logs also require Change read permission.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " WorkLogDate")
                col3header = Application.Item(Session("Language") & " Agent")
                col4header = Application.Item(Session("Language") & " Comments")

                SortString = "ChangeWorkLogID Desc"
            End If
        End If
        '*************************************************************************************************
        If [Module] = "ProblemWorklog" Then
            ' Problem work logs fall under Incident permission, matching the Problem block above.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                FieldList = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " WorkLogDate")
                col3header = Application.Item(Session("Language") & " Agent")
                col4header = Application.Item(Session("Language") & " Comments")
                SortString = "ProblemWorklogID Desc"
            End If
        End If
        '*****************************************************************************************

        If [Module] = "KnownErrorWorklog" Then
            ' Known error work logs fall under Incident permission, matching the KnownError block.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                FieldList = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " WorkLogDate")
                col3header = Application.Item(Session("Language") & " Agent")
                col4header = Application.Item(Session("Language") & " Comments")
                SortString = "KnownErrorWorklogID Desc"
            End If
        End If
        '************************************Code corresponding to survey starts here***********************
        If [Module] = "Survey" Then
            ' Survey checks its own module name. It sorts ascending by SurveyID, so the oldest
            ' appear first.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", [Module])) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Survey Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " SurveyName")
                col3header = Application.Item(Session("Language") & " Status")
                col4header = Application.Item(Session("Language") & " Module")
                SortString = "SurveyID Asc"
            End If
        End If
        '****************************************Code corresponding to survey ends here ***********************
        '**********************code corresponding to finance starts here *********************************************
        If [Module] = "Site" Then
            ' Site, BusinessUnit, Organization and Department all show Parent Company in the third
            ' column, taken from CompanyName.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Parent Company")
                col4header = Application.Item(Session("Language") & " BusinessUnitName")

                SortString = "SiteName Asc"
            End If
        End If
        '***********************************************************************************
        If [Module] = "BusinessUnit" Then
            ' Business units use StreetAddress as the fourth column instead of a business unit
            ' name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Parent Company")
                col4header = Application.Item(Session("Language") & " Street Address")

                SortString = "BusinessUnitName Asc"
            End If
        End If
        If [Module] = "Organization" Then
            ' Organizations sort alphabetically by name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Parent Company")
                col4header = Application.Item(Session("Language") & " BusinessUnitName")

                SortString = "OrganizationName Asc"
            End If
        End If
        '*******************************************************************************************************
        If [Module] = "Department" Then
            ' Departments show their business unit under a parent business unit header.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Parent Company")
                col4header = Application.Item(Session("Language") & " Parent Business Unt")

                SortString = "DepartmentName Asc"
            End If
        End If
        '********************************code corresponding to finance ends here ******************************************************

        '******************************Code corresponding to Project ID starts here***************************************************
        If [Module] = "Project" Then
            ' Project checks permission under the literal "Project", which is the same as its
            ' module name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Type")
                col4header = Application.Item(Session("Language") & " Status")

                SortString = "ProjectName Asc"
            End If
        End If
        '******************************Code corresponding to Project ID ends here **********************************************
        '*************************************************************************************
        If [Module] = "Software" Then
            ' Software is gated by Asset read permission and sorts by name.
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("SLAAssociationSearchEAModule")
                Exit Sub
            Else
                'The select fields must be separated with Commas
                FieldList = [Module] & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"

                col1header = Application.Item(Session("Language") & " ID")
                col2header = Application.Item(Session("Language") & " Name")
                col3header = Application.Item(Session("Language") & " Description")
                col4header = Application.Item(Session("Language") & " Publisher")

                SortString = "SoftwareName Asc"
            End If
        End If
        '********************************************************************************************************
        If FieldList = "" Then Exit Sub
        '*****************************************************************************************************************
        If Trim([Module]).Length Then
            'The next step is to perform the search on all data colums using the FieldList from above and
            'grab all records based import on the MaxRows allowed. The sort order is applied on import here
            '1 paramter for the Module recordtype, 2nd parameter for the FieldList, 3rd Parameter for the TempSearchCriteria,
            ' 4th parameter for the rows they are allowed to return as MaxRows, and finally we send the sort order and filter on the page
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' The EAGet arguments are, in order: table, field list, Where clause, maximum
                ' rows, sort, login type, login ID and session ID. The maximum number of rows
                ' comes from Session("MaxRows").
                RS = .EAGet([Module], FieldList, TempSearchCriteria, Session("MaxRows"), SortString, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            ' The COM object is released as soon as the recordset has been returned.
            bizObject = Nothing

            Dim intStartRecord As Integer
            Dim intEndRecord As Integer
            Dim TotRecords As Object

            ' The total is read from the recordset and is used only in the "Of" part of
            ' NumFoundLabel2.
            TotRecords = RS.RecordCount

            ' Create a DataTable
            Dim dbConn As System.Data.OleDb.OleDbDataAdapter
            Dim ds As System.Data.DataSet
            ' OleDbDataAdapter.Fill can read an ADO Recordset, copying its rows into a DataTable
            ' named "Results". No connection is opened here.
            dbConn = New System.Data.OleDb.OleDbDataAdapter
            ds = New System.Data.DataSet

            ' Fill the DataTable with the results
            dbConn.Fill(ds, RS, "Results")

            ' Set the columns where we're going to bind the field
            Datagrid2.Columns.Clear()
            ' Keying rows on C1 makes the item's ID the DataKey for every module.
            Datagrid2.DataKeyField = "C1"

            ' The ID column is a button. Clicking it raises the grid's item command with
            ' CommandName "C1_Click".
            Dim col1 As New ButtonColumn
            col1.HeaderText = col1header
            col1.DataTextField = "C1"
            col1.CommandName = "C1_Click"
            col1.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(col1)

            ' The remaining three columns are plain bound columns. Thanks to the aliases, their
            ' DataField values stay the same for every module.
            Dim col2 As New BoundColumn
            col2.HeaderText = col2header
            col2.DataField = "C2"
            Datagrid2.Columns.Add(col2)

            Dim col3 As New BoundColumn
            col3.HeaderText = col3header
            col3.DataField = "C3"
            Datagrid2.Columns.Add(col3)

            Dim col4 As New BoundColumn
            col4.HeaderText = col4header
            col4.DataField = "C4"
            Datagrid2.Columns.Add(col4)

            ' Fill the Datagrid with the DataTable
            Datagrid2.DataSource = ds.Tables(0)

            ' Bind the data
            Datagrid2.DataBind()

            ' With no rows on this page, the grid and page label are hidden.
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                Datagrid2.Visible = False
                ' The stored criteria is checked rather than the wrapped one. A rejected "1=2"
                ' therefore still matches even after it became "(1=2) And IncidentID > 0", and no
                ' message is shown.
                If Left(Session("SLAAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application.Item(Session("Language") & " No Records found that meet this criteria")
                    NumFoundLabel2.ForeColor = System.Drawing.Color.White
                End If

            Else
                ' CurrentPageIndex starts at zero, so page index 0 of 3 reads "Viewing Page 1 Of
                ' 3".
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = System.Drawing.Color.White
                Datagrid2.Visible = True

                ' Calculate our paging info
                intStartRecord = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19
                intEndRecord = intStartRecord + Datagrid2.Items.Count - 1
                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & intStartRecord & "-" & intEndRecord & " " & Application.Item(Session("Language") & " Of") & " " & TotRecords
                NumFoundLabel2.ForeColor = System.Drawing.Color.White

            End If

            'Clean up the variables
            dbConn.Dispose()

            'Clean up the objects
            bizObject = Nothing
        End If
        'Set the selected index back to the selected row
        If Not IsNothing(Session("SLAHighlightedModuleAssociationID")) Then
            ' The stored value is a row index within the current page. It is reselected and
            ' coloured grey with white text after each bind.
            Datagrid2.SelectedIndex = CType(Session("SLAHighlightedModuleAssociationID"), Integer)
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
        End If
' A trapped error lands here and the method simply ends, with no message shown.
PageError:

    End Sub

End Class
