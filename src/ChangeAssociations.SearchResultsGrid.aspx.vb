Imports ADODB
Imports System.Configuration.ConfigurationManager

Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds and binds Datagrid2 from two session values: ChangeAssociationSearchCriteria, a SQL
    ''' where clause, and ChangeAssociationSearchEAModule, the module to search. Each known module
    ''' chooses a permission module, four source columns aliased C1 to C4, localized headers and a
    ''' sort order. The rows come from the business object's EAGet as an ADO Recordset, which is
    ''' copied into a DataSet and bound to freshly built columns. The labels, page index and
    ''' highlighted row are then updated.
    ''' </summary>
    Sub BindData2()
        If Session("Tracing") = "False" Then
            On Error GoTo GoExit
        End If

        Dim strCol1 As String
        Dim strCol2 As String
        Dim strCol3 As String
        Dim strCol4 As String
        Dim objResults As Recordset = New Recordset
        Dim SelectFieldsString As String = ""
        Dim OrderBy As Object
        Dim strSearchCriteriaString As String
        Dim MaxRows As Object
        Dim TotalRows As Object
        Dim ObjBiz As Object
        Dim OleDbDataAdapter1 As System.Data.OleDb.OleDbDataAdapter
        Dim DataSet1 As System.Data.DataSet
        Dim tmpBC As System.Web.UI.WebControls.ButtonColumn
        Dim tmpBC2 As System.Web.UI.WebControls.BoundColumn
        Dim tmpBC3 As System.Web.UI.WebControls.BoundColumn
        Dim tmpBC4 As System.Web.UI.WebControls.BoundColumn
        Dim maxrange As Integer
        Dim minrange As Integer

        ' Without stored criteria there is nothing to search. The grid is hidden and the labels
        ' are blanked so that no stale results remain on the page.
        If Not IsNothing(Session("ChangeAssociationSearchCriteria")) Then
            strSearchCriteriaString = Session("ChangeAssociationSearchCriteria")
        Else
            strSearchCriteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Me.Datagrid2.Dispose()
            Me.Datagrid2.Visible = False
            Exit Sub
        End If

        ' A missing module is treated the same way. This is also the state left behind after a
        ' permission denial below removes the module from session.
        If IsNothing(Session("ChangeAssociationSearchEAModule")) Then
            strSearchCriteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Me.Datagrid2.Dispose()
            Me.Datagrid2.Visible = False
            Exit Sub
        End If

        MaxRows = Session("MaxRows")

        Dim SearchEAModule As String = Session("ChangeAssociationSearchEAModule")

        ' For Incident, the stored clause is wrapped and extended. For example, Status='Open'
        ' becomes (Status='Open') And IncidentID > 0, which keeps rows whose ID is zero or
        ' negative out of the results.
        If SearchEAModule = "Incident" Then

            ' Single quotes in the login ID are doubled before the permission check, so O'Brien is
            ' passed as O''Brien.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                ' After a denial the module is removed from session. Later calls therefore stop at
                ' the missing-module check until a module is chosen again.
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Summary" & " as C2" & ", " & "ContactID" & " as C3" & ", " & "Status" & " as C4"
            strCol1 = Application.Item(Session("Language") & " IncidentID")
            strCol2 = Application.Item(Session("Language") & " Summary")
            strCol3 = Application.Item(Session("Language") & " ContactID")
            strCol4 = Application.Item(Session("Language") & " Status")
            OrderBy = "IncidentID Desc"
            strSearchCriteriaString = "(" & strSearchCriteriaString & ") And IncidentID > 0"
        End If

        ' Problem records need Read permission on the Incident module rather than on Problem. No
        ' ID > 0 condition is added to the clause.
        If SearchEAModule = "Problem" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Summary" & " as C2" & ", " & "ContactID" & " as C3" & ", " & "Status" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ProblemID")
            strCol2 = Application.Item(Session("Language") & " Summary")
            strCol3 = Application.Item(Session("Language") & " ContactID")
            strCol4 = Application.Item(Session("Language") & " Status")
            OrderBy = "ProblemID Desc"
        End If

        ' KnownError follows the Problem pattern: Incident Read permission, ID-descending order
        ' and no extra ID condition.
        If SearchEAModule = "KnownError" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Summary" & " as C2" & ", " & "ContactID" & " as C3" & ", " & "Status" & " as C4"
            strCol1 = Application.Item(Session("Language") & " KnownErrorID")
            strCol2 = Application.Item(Session("Language") & " Summary")
            strCol3 = Application.Item(Session("Language") & " ContactID")
            strCol4 = Application.Item(Session("Language") & " Status")
            OrderBy = "KnownErrorID Desc"
        End If

        ' Asset checks its own module and appends AssetID > 0 to the wrapped clause.
        If SearchEAModule = "Asset" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "AssetName" & " as C2" & ", " & "Asset" & " as C3" & ", " & "Owner" & " as C4"
            strCol1 = Application.Item(Session("Language") & " AssetID")
            strCol2 = Application.Item(Session("Language") & " Asset Name")
            strCol3 = Application.Item(Session("Language") & " Asset")
            strCol4 = Application.Item(Session("Language") & " Owner")
            OrderBy = "AssetID Desc"
            strSearchCriteriaString = "(" & strSearchCriteriaString & ") And AssetID > 0"
        End If

        ' Component needs Asset Read permission. C2 and C3 are the component and its name, and
        ' ComponentID > 0 is appended.
        If SearchEAModule = "Component" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Component" & " as C2" & ", " & "ComponentName" & " as C3" & ", " & "Status" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ComponentID")
            strCol2 = Application.Item(Session("Language") & " Component")
            strCol3 = Application.Item(Session("Language") & " Name")
            strCol4 = Application.Item(Session("Language") & " Status")
            OrderBy = "ComponentID Desc"
            strSearchCriteriaString = "(" & strSearchCriteriaString & ") And ComponentID > 0"
        End If

        ' Change lists Status before Summary, unlike Incident, so the header order below is set to
        ' match the C2 to C4 aliases.
        If SearchEAModule = "Change" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Status" & " as C2" & ", " & "ContactID" & " as C3" & ", " & "Summary" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ChangeID")
            strCol2 = Application.Item(Session("Language") & " Status")
            strCol3 = Application.Item(Session("Language") & " ContactID")
            strCol4 = Application.Item(Session("Language") & " Summary")
            OrderBy = "ChangeID Desc"
            strSearchCriteriaString = "(" & strSearchCriteriaString & ") And ChangeID > 0"
        End If

        ' Task needs Change Read permission, uses the same column layout as Change and appends
        ' TaskID > 0.
        If SearchEAModule = "Task" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If


            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "Status" & " as C2" & ", " & "ContactID" & " as C3" & ", " & "Summary" & " as C4"
            strCol1 = Application.Item(Session("Language") & " TaskID")
            strCol2 = Application.Item(Session("Language") & " Status")
            strCol3 = Application.Item(Session("Language") & " ContactID")
            strCol4 = Application.Item(Session("Language") & " Summary")
            OrderBy = "TaskID Desc"
            strSearchCriteriaString = "(" & strSearchCriteriaString & ") And TaskID > 0"
        End If

        ' The key column here is Contact_ID, with an underscore, while rows are sorted by
        ' ContactID ascending. C1, the value used as the grid's key, is therefore the underscored
        ' column.
        If SearchEAModule = "Contact" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "_ID" & " as C1" & ", " & "ContactID" & " as C2" & ", " & "FirstName" & " as C3" & ", " & "LastName" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " ContactID")
            strCol3 = Application.Item(Session("Language") & " Firstname")
            strCol4 = Application.Item(Session("Language") & " LastName")
            OrderBy = "ContactID Asc"
        End If


        ' Company needs Contact Read permission. It shows name, city and state/province, sorted
        ' alphabetically by name.
        If SearchEAModule = "Company" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "CompanyName" & " as C2" & ", " & "City" & " as C3" & ", " & "StateProv" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " CompanyName")
            strCol3 = Application.Item(Session("Language") & " City")
            strCol4 = Application.Item(Session("Language") & " State/Prov")
            OrderBy = "CompanyName Asc"
        End If

        ' PurchaseOrder checks its own module and sorts descending on the PurchaseOrder column,
        ' not on the ID.
        If SearchEAModule = "PurchaseOrder" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "PurchaseOrder" & " as C2" & ", " & "Status" & " as C3" & ", " & "Supplier" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " PurchaseOrder")
            strCol3 = Application.Item(Session("Language") & " Status")
            strCol4 = Application.Item(Session("Language") & " Supplier")
            OrderBy = "PurchaseOrder Desc"
        End If

        ' KnowledgeBase column names use a KB prefix instead of the module name, so the select
        ' list is written out in full. Permission is checked against Incident.
        If SearchEAModule = "KnowledgeBase" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "KBID" & " as C1" & ", " & "KBSummary" & " as C2" & ", " & "KBStatus" & " as C3" & ", " & "KBDescription" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Summary")
            strCol3 = Application.Item(Session("Language") & " Status")
            strCol4 = Application.Item(Session("Language") & " Description")
            OrderBy = "KBID Desc"
        End If

        ' WhiteBoard also spells out its columns. C2 is the posting date and C4 is the message
        ' text.
        If SearchEAModule = "WhiteBoard" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "WhiteBoardID" & " as C1" & ", " & "PostingDate" & " as C2" & ", " & "Status" & " as C3" & ", " & "Message" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Posting Date")
            strCol3 = Application.Item(Session("Language") & " Status")
            strCol4 = Application.Item(Session("Language") & " Message")
            OrderBy = "WhiteBoardID Desc"
        End If

        ' SLA builds its select list without a CheckPermissions call. It sorts by SLAID ascending.
        If SearchEAModule = "SLA" Then
            SelectFieldsString = "SLAID" & " as C1" & ", " & "SLAName" & " as C2" & ", " & "Enabled" & " as C3" & ", " & "EAModule" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " SLAName")
            strCol3 = Application.Item(Session("Language") & " Enabled")
            strCol4 = Application.Item(Session("Language") & " SLA Module")
            OrderBy = "SLAID Asc"
        End If

        ' Incident work logs are keyed by WorkLogID and need Incident Read permission. Like the
        ' other work-log modules, they show date, agent and comments.
        If SearchEAModule = "IncidentWorkLog" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "WorkLogID" & " as C1" & ", " & "WorkLogDate" & " as C2" & ", " & "Agent" & " as C3" & ", " & "Comments" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Worklog Date")
            strCol3 = Application.Item(Session("Language") & " Agent")
            strCol4 = Application.Item(Session("Language") & " Comments")
            OrderBy = "WorkLogID Desc"
        End If

        ' Task work logs need Change Read permission.
        If SearchEAModule = "TaskWorkLog" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "TaskWorkLogID" & " as C1" & ", " & "WorkLogDate" & " as C2" & ", " & "Agent" & " as C3" & ", " & "Comments" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Worklog Date")
            strCol3 = Application.Item(Session("Language") & " Agent")
            strCol4 = Application.Item(Session("Language") & " Comments")
            OrderBy = "TaskWorkLogID Desc"
        End If

        ' Change work logs need Change Read permission.
        If SearchEAModule = "ChangeWorkLog" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "ChangeWorkLogID" & " as C1" & ", " & "WorkLogDate" & " as C2" & ", " & "Agent" & " as C3" & ", " & "Comments" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " WorkLogDate")
            strCol3 = Application.Item(Session("Language") & " Agent")
            strCol4 = Application.Item(Session("Language") & " Comments")
            OrderBy = "ChangeWorkLogID Desc"
        End If

        ' Problem work logs need Incident Read permission, the same as Problem itself.
        If SearchEAModule = "ProblemWorklog" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "ProblemWorklogID" & " as C1" & ", " & "WorkLogDate" & " as C2" & ", " & "Agent" & " as C3" & ", " & "Comments" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " WorkLogDate")
            strCol3 = Application.Item(Session("Language") & " Agent")
            strCol4 = Application.Item(Session("Language") & " Comments")
            OrderBy = "ProblemWorklogID Desc"
        End If

        ' Known-error work logs pass their own module name, KnownErrorWorklog, to
        ' CheckPermissions, while the denial message names the Incident Management module.
        If SearchEAModule = "KnownErrorWorklog" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = "KnownErrorWorklogID" & " as C1" & ", " & "WorkLogDate" & " as C2" & ", " & "Agent" & " as C3" & ", " & "Comments" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " WorkLogDate")
            strCol3 = Application.Item(Session("Language") & " Agent")
            strCol4 = Application.Item(Session("Language") & " Comments")
            OrderBy = "KnownErrorWorklogID Desc"
        End If

        ' Survey checks its own module. C4 is the module the survey belongs to.
        If SearchEAModule = "Survey" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view Survey Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If


            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "SurveyName" & " as C2" & ", " & "SurveyStatus" & " as C3" & ", " & "SurveyModule" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " SurveyName")
            strCol3 = Application.Item(Session("Language") & " Status")
            strCol4 = Application.Item(Session("Language") & " Module")
            OrderBy = "SurveyID Asc"
        End If

        ' Site, BusinessUnit, Organization and Department all need Contact Read permission. They
        ' show a name plus parent company and business-unit columns, sorted by name.
        If SearchEAModule = "Site" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "SiteName" & " as C2" & ", " & "CompanyName" & " as C3" & ", " & "BusinessUnitName" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Parent Company")
            strCol4 = Application.Item(Session("Language") & " BusinessUnitName")
            OrderBy = "SiteName Asc"
        End If

        If SearchEAModule = "BusinessUnit" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "BusinessUnitName" & " as C2" & ", " & "CompanyName" & " as C3" & ", " & "StreetAddress" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Parent Company")
            strCol4 = Application.Item(Session("Language") & " Street Address")
            OrderBy = "BusinessUnitName Asc"
        End If

        If SearchEAModule = "Organization" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "OrganizationName" & " as C2" & ", " & "CompanyName" & " as C3" & ", " & "BusinessUnitName" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Parent Company")
            strCol4 = Application.Item(Session("Language") & " BusinessUnitName")
            OrderBy = "OrganizationName Asc"
        End If

        If SearchEAModule = "Department" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "DepartmentName" & " as C2" & ", " & "CompanyName" & " as C3" & ", " & "BusinessUnitName" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Parent Company")
            strCol4 = Application.Item(Session("Language") & " Parent Business Unt")
            OrderBy = "DepartmentName Asc"
        End If

        ' Project checks its own module and sorts alphabetically by project name.
        If SearchEAModule = "Project" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", SearchEAModule) Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "ProjectName" & " as C2" & ", " & "ProjectType" & " as C3" & ", " & "Status" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Type")
            strCol4 = Application.Item(Session("Language") & " Status")
            OrderBy = "ProjectName Asc"
        End If

        ' Software needs Asset Read permission and sorts by software name.
        If SearchEAModule = "Software" Then

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ChangeAssociationSearchEAModule")
                Exit Sub
            End If

            SelectFieldsString = SearchEAModule & "ID" & " as C1" & ", " & "SoftwareName" & " as C2" & ", " & "Description" & " as C3" & ", " & "Publisher" & " as C4"
            strCol1 = Application.Item(Session("Language") & " ID")
            strCol2 = Application.Item(Session("Language") & " Name")
            strCol3 = Application.Item(Session("Language") & " Description")
            strCol4 = Application.Item(Session("Language") & " Publisher")
            OrderBy = "SoftwareName Asc"
        End If

        ' A module name that matched none of the blocks above leaves the select list empty. The
        ' method then exits and the grid keeps whatever it showed before.
        If SelectFieldsString = "" Then Exit Sub

        If Trim(SearchEAModule).Length <> 0 Then
            ObjBiz = CreateObject("EasyAccess.biz")

            ' EAGet receives the module, the aliased select list, the possibly extended where
            ' clause, the session MaxRows limit, the sort order and the caller's login type, login
            ' ID and session ID. The returned Recordset's RecordCount becomes the total shown in
            ' the label below.
            objResults = ObjBiz.EAGet(SearchEAModule, SelectFieldsString, strSearchCriteriaString, Session("MaxRows"), OrderBy, Session("LoginType"), Session("LoginID"), Session.SessionID)
            TotalRows = objResults.RecordCount


            OleDbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter
            DataSet1 = New System.Data.DataSet

            ' The OleDbDataAdapter overload that takes an ADO Recordset copies its rows into a
            ' DataTable named Results. That table becomes Tables(0), the grid's data source.
            OleDbDataAdapter1.Fill(DataSet1, objResults, "Results")

            ' Columns are rebuilt on every bind because the C1 to C4 meanings and headers change
            ' with the module. DataKeyField C1 puts each row's ID into DataKeys.
            Datagrid2.Columns.Clear()
            Datagrid2.DataKeyField = "C1"

            ' The first column is a link-style button. Its CommandName C1_Click is the value an
            ' ItemCommand handler matches when an ID is clicked.
            tmpBC = New System.Web.UI.WebControls.ButtonColumn
            tmpBC.HeaderText = strCol1
            tmpBC.DataTextField = "C1"
            tmpBC.CommandName = "C1_Click"
            tmpBC.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(tmpBC)

            tmpBC2 = New System.Web.UI.WebControls.BoundColumn
            tmpBC2.HeaderText = strCol2
            tmpBC2.DataField = "C2"
            Datagrid2.Columns.Add(tmpBC2)

            tmpBC3 = New System.Web.UI.WebControls.BoundColumn
            tmpBC3.HeaderText = strCol3
            tmpBC3.DataField = "C3"
            Datagrid2.Columns.Add(tmpBC3)

            tmpBC4 = New System.Web.UI.WebControls.BoundColumn
            tmpBC4.HeaderText = strCol4
            tmpBC4.DataField = "C4"
            Datagrid2.Columns.Add(tmpBC4)

            Datagrid2.DataSource = DataSet1.Tables(0)
            Datagrid2.DataBind()

            ' With no rows, both the grid and the page label are hidden. A stored clause starting
            ' with 1=2 marks a rejected or empty search, so no "not found" text is shown for it.
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False

                Datagrid2.Visible = False
                If Left(Session("ChangeAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application.Item(Session("Language") & " No Records found that meet this criteria")
                    NumFoundLabel2.ForeColor = Drawing.Color.White
                End If
            Else
                ' The page label is one-based. For example, CurrentPageIndex 0 with PageCount 3
                ' reads "Viewing Page 1 Of 3".
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & CStr(Datagrid2.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & CStr(Datagrid2.PageCount)
                PageLabel2.Visible = True
                PageLabel2.ForeColor = Drawing.Color.White


                Datagrid2.Visible = True

                ' The displayed range assumes 20 rows per page. At page index 2, minrange is
                ' 3*20-19 = 41; with 7 rows on that page, maxrange is 41+7-1 = 47. The label then
                ' reads "Displaying 41-47 Of" followed by the recordset's total.
                minrange = (Datagrid2.CurrentPageIndex + 1) * 20 - 19
                maxrange = minrange + Datagrid2.Items.Count - 1

                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & minrange & "-" & maxrange & " " & Application.Item(Session("Language") & " Of") & " " & TotalRows

                NumFoundLabel2.ForeColor = Drawing.Color.White
            End If
            OleDbDataAdapter1.Dispose()
            ObjBiz = Nothing
        End If

        ' The page index kept in session is applied to the grid after the bind above has run.
        ' Search_Click sets that session value to 0 before calling here.
        If Not IsNothing(Session("ChangeAssociationsDatagrid2PageIndex")) Then
            Datagrid2.CurrentPageIndex = Session("ChangeAssociationsDatagrid2PageIndex")
        End If

        ' The stored highlight is a row index within the current page. It is applied only when it
        ' is below Items.Count, so SelectedItem refers to an existing row before it is coloured
        ' gray with white text.
        If Not IsNothing(Session("ChangeHighlightedModuleAssociationID")) AndAlso CInt(Session("ChangeHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
            Datagrid2.SelectedIndex = Session("ChangeHighlightedModuleAssociationID")
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
        End If

' When tracing is off, every trapped error lands here and the method ends without showing any
' message.
GoExit:
    End Sub
End Class
