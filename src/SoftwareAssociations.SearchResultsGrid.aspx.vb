Imports System.Web

Partial Class SoftwareAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills Datagrid2 with one page of records from the module named in
    ''' Session("SoftwareAssociationSearchEAModule"), filtered by the WHERE text that Search_Click
    ''' stores in Session("SoftwareAssociationSearchCriteria"). Each supported module chooses a
    ''' permission check, a select list aliased to C1–C4, four localized headers and a sort order.
    ''' The rows are then fetched through EasyAccess.biz, copied into a DataSet and bound to four
    ''' fixed columns, and the paging and count labels are set from the result.
    ''' </summary>
    Sub BindData2()
        ' Only when Tracing is "False" do errors jump to the empty label at the end, which ends
        ' the method quietly. Otherwise a runtime error propagates to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim PK1Column As String
        Dim Col1Header As String
        Dim Col2Header As String
        Dim Col3Header As String
        Dim Col4Header As String
        Dim strAppName As String
        Dim SearchCriteria As String
        Dim strSupplier As String
        ' The variable named objDataSet holds an OleDbDataAdapter, and objDataTable holds a
        ' DataSet. Both serve only to copy the ADO recordset into something the grid can bind to.
        Dim objDataSet As Data.OleDb.OleDbDataAdapter
        Dim objDataTable As DataSet
        ' This empty recordset is replaced by the one EAGet returns.
        Dim rsData As ADODB.Recordset = New ADODB.Recordset
        Dim sError As String
        Dim bizObject As Object
        Dim objMaxRows As Object
        Dim objOrderBy As Object
        Dim intRecordCount As Integer
        Dim objColumn As System.Web.UI.WebControls.BoundColumn
        Dim objButtonColumn As System.Web.UI.WebControls.ButtonColumn
        Dim nFrom As Integer
        Dim nTo As Integer

        ' Without stored criteria there is nothing to show, so the grid is disposed and hidden and
        ' both labels are cleared before returning.
        If Not IsNothing(Session("SoftwareAssociationSearchCriteria")) Then
            SearchCriteria = Session("SoftwareAssociationSearchCriteria")
        Else
            SearchCriteria = "1=2"
            Me.NumFoundLabel2.Text = ""
            Me.PageLabel2.Text = ""
            Me.Datagrid2.Dispose()
            Me.Datagrid2.Visible = False
            Exit Sub
        End If

        ' The module key must be present as well; without it the grid is hidden in the same way.
        If IsNothing(Session("SoftwareAssociationSearchEAModule")) Then
            SearchCriteria = "1=2"
            Me.NumFoundLabel2.Text = ""
            Me.PageLabel2.Text = ""
            Me.Datagrid2.Dispose()
            Me.Datagrid2.Visible = False
            Exit Sub
        Else
            objMaxRows = Session("MaxRows")
            strAppName = Session("SoftwareAssociationSearchEAModule")

            ' The branches below are separate If blocks rather than an ElseIf chain, but each
            ' compares against a different name, so at most one runs. Incident checks read
            ' permission on itself.
            If strAppName = "Incident" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ' A denial writes a VBScript MsgBox block into ErrorMessage, localized by
                    ' session language, and leaves the grid as it was.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    ' Removing the module key makes later calls stop at the check above until the
                    ' key is set again, instead of retrying the denied query.
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
                ' Headers are localized the same way: session language, a space, then the English
                ' caption.
                Col1Header = Application.Item(Session("Language") & " IncidentID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " ContactID")
                Col4Header = Application.Item(Session("Language") & " Status")
                ' objOrderBy is passed to EAGet as the sort clause. Descending ID puts the newest
                ' incidents first.
                objOrderBy = "IncidentID Desc"
                ' Wrapping the stored text in parentheses keeps an OR inside it from escaping the
                ' ID filter. For example, Status = 'Open' Or Status = 'New' becomes (Status =
                ' 'Open' Or Status = 'New') And IncidentID > 0, so rows with an ID of 0 or below
                ' are never listed.
                SearchCriteria = "(" & SearchCriteria & ")" & " And IncidentID > 0"

            End If

            If strAppName = "Problem" Then

                ' Problem records are guarded by read permission on Incident, not on Problem.
                ' KnownError, KnowledgeBase and the incident-side work logs below follow the same
                ' rule.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' The select list aliases each module's columns to C1–C4, so the grid columns
                ' built later are the same for every module.
                PK1Column = strAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
                Col1Header = Application.Item(Session("Language") & " ProblemID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " ContactID")
                Col4Header = Application.Item(Session("Language") & " Status")
                ' Unlike Incident, Problem adds no ID filter, so the stored criteria pass through
                ' unchanged.
                objOrderBy = "ProblemID Desc"
            End If

            ' KnownError mirrors Problem: Incident permission, the same four fields and no extra
            ' ID filter.
            If strAppName = "KnownError" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
                Col1Header = Application.Item(Session("Language") & " KnownErrorID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " ContactID")
                Col4Header = Application.Item(Session("Language") & " Status")
                objOrderBy = "KnownErrorID Desc"
            End If

            If strAppName = "Software" Then

                ' Software is guarded by the Asset permission, as is Component below.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' Software shows the Software and SoftwareName columns, with Owner as the fourth.
                PK1Column = strAppName & "ID as C1, Software as C2, SoftwareName as C3, Owner as C4"

                Col1Header = Application.Item(Session("Language") & " SoftwareID")
                Col2Header = Application.Item(Session("Language") & " Software")
                Col3Header = Application.Item(Session("Language") & " SoftwareName")
                Col4Header = Application.Item(Session("Language") & " Owner")
                objOrderBy = "SoftwareID Desc"
            End If

            ' Asset is checked against its own permission.
            If strAppName = "Asset" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, Asset as C2, AssetName as C3, Owner as C4"
                Col1Header = Application.Item(Session("Language") & " AssetID")
                Col2Header = Application.Item(Session("Language") & " Asset")
                Col3Header = Application.Item(Session("Language") & " AssetName")
                Col4Header = Application.Item(Session("Language") & " Owner")
                objOrderBy = "AssetID Desc"
                ' Asset, Component, Change and Task are the other modules that get the
                ' parenthesized "ID > 0" filter.
                SearchCriteria = "(" & SearchCriteria & ")" & " And AssetID > 0"
            End If

            ' Component shows ComponentName under a Name header and a Status column.
            If strAppName = "Component" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
                Col1Header = Application.Item(Session("Language") & " ComponentID")
                Col2Header = Application.Item(Session("Language") & " Component")
                Col3Header = Application.Item(Session("Language") & " Name")
                Col4Header = Application.Item(Session("Language") & " Status")
                objOrderBy = "ComponentID Desc"
                SearchCriteria = "(" & SearchCriteria & ")" & " And ComponentID > 0"
            End If

            ' Change is checked against its own permission and filtered to ChangeID > 0, like
            ' Incident.
            If strAppName = "Change" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If
                PK1Column = strAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
                Col1Header = Application.Item(Session("Language") & " ChangeID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " ContactID")
                Col4Header = Application.Item(Session("Language") & " Status")
                objOrderBy = "ChangeID Desc"
                SearchCriteria = "(" & SearchCriteria & ")" & " And ChangeID > 0"
            End If

            If strAppName = "Task" Then

                ' Task is guarded by read permission on Change, as are the task and change work
                ' logs below.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If
                PK1Column = strAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
                Col1Header = Application.Item(Session("Language") & " TaskID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " ContactID")
                Col4Header = Application.Item(Session("Language") & " Status")
                objOrderBy = "TaskID Desc"
                SearchCriteria = "(" & SearchCriteria & ")" & " And TaskID > 0"
            End If

            ' Contact is checked against its own permission and sorted by ContactID ascending.
            If strAppName = "Contact" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' The key column is strAppName & "_ID", giving Contact_ID with an underscore,
                ' while ContactID appears separately as C2.
                PK1Column = strAppName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " ContactID")
                Col3Header = Application.Item(Session("Language") & " Firstname")
                Col4Header = Application.Item(Session("Language") & " LastName")
                objOrderBy = "ContactID Asc"
            End If

            If strAppName = "Company" Then

                ' Company is guarded by the Contact permission, as are Site, BusinessUnit,
                ' Organization and Department below.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " CompanyName")
                Col3Header = Application.Item(Session("Language") & " City")
                Col4Header = Application.Item(Session("Language") & " State/Prov")
                ' The organisational modules sort by name ascending, while most record modules
                ' sort by ID descending.
                objOrderBy = "CompanyName Asc"
            End If

            If strAppName = "PurchaseOrder" Then

                ' Purchase orders are checked against their own PurchaseOrder permission.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read Purchase Order Information.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " PurchaseOrder")
                Col3Header = Application.Item(Session("Language") & " Status")
                Col4Header = Application.Item(Session("Language") & " Supplier")
                ' Purchase orders sort descending on the PurchaseOrder column rather than on the
                ' ID.
                objOrderBy = "PurchaseOrder Desc"
            End If


            If strAppName = "KnowledgeBase" Then

                ' Knowledge base entries are guarded by Incident permission.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' Knowledge base columns carry a KB prefix, so this select list is written out in
                ' full instead of being built from strAppName.
                PK1Column = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Summary")
                Col3Header = Application.Item(Session("Language") & " Status")
                Col4Header = Application.Item(Session("Language") & " Description")
                objOrderBy = "KBID Desc"
            End If

            If strAppName = "WhiteBoard" Then

                ' WhiteBoard is checked against its own permission. PostingDate and Message fill
                ' the second and fourth columns.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Whiteboard.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Posting Date")
                Col3Header = Application.Item(Session("Language") & " Status")
                Col4Header = Application.Item(Session("Language") & " Message")
                objOrderBy = "WhiteBoardID Desc"
            End If

            If strAppName = "SLA" Then
                ' SLA rows show the name, the enabled flag and the module the SLA applies to,
                ' sorted by ID ascending.
                PK1Column = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " SLAName")
                Col3Header = Application.Item(Session("Language") & " Enabled")
                Col4Header = Application.Item(Session("Language") & " SLA Module")
                objOrderBy = "SLAID Asc"
            End If

            If strAppName = "IncidentWorkLog" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub

                End If

                ' Incident work log rows are keyed on WorkLogID. The task, change, problem and
                ' known-error logs each use their own prefixed ID column.
                PK1Column = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Worklog Date")
                Col3Header = Application.Item(Session("Language") & " Agent")
                Col4Header = Application.Item(Session("Language") & " Comments")
                objOrderBy = "WorkLogID Desc"
            End If

            If strAppName = "TaskWorkLog" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub

                End If
                ' Task work log rows show date, agent and comments, keyed on TaskWorkLogID.
                PK1Column = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Worklog Date")
                Col3Header = Application.Item(Session("Language") & " Agent")
                Col4Header = Application.Item(Session("Language") & " Comments")
                objOrderBy = "TaskWorkLogID Desc"
            End If

            ' Change work logs follow the same Change-permission rule as task work logs.
            If strAppName = "ChangeWorkLog" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If
                PK1Column = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " WorkLogDate")
                Col3Header = Application.Item(Session("Language") & " Agent")
                Col4Header = Application.Item(Session("Language") & " Comments")
                objOrderBy = "ChangeWorkLogID Desc"
            End If

            If strAppName = "ProblemWorklog" Then

                ' Problem work logs and known-error work logs are both guarded by Incident
                ' permission.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub

                End If

                PK1Column = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " WorkLogDate")
                Col3Header = Application.Item(Session("Language") & " Agent")
                Col4Header = Application.Item(Session("Language") & " Comments")
                objOrderBy = "ProblemWorklogID Desc"
            End If
            If strAppName = "KnownErrorWorklog" Then

                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub

                End If

                PK1Column = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " WorkLogDate")
                Col3Header = Application.Item(Session("Language") & " Agent")
                Col4Header = Application.Item(Session("Language") & " Comments")
                objOrderBy = "KnownErrorWorklogID Desc"
            End If

            If strAppName = "Survey" Then
                ' Survey is checked against its own permission and sorted by ID ascending.
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strAppName) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Survey module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " SurveyName")
                Col3Header = Application.Item(Session("Language") & " Status")
                Col4Header = Application.Item(Session("Language") & " Module")
                objOrderBy = "SurveyID Asc"
            End If

            If strAppName = "Site" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' Site rows show the parent company and business unit in the third and fourth
                ' columns, sorted by site name.
                PK1Column = strAppName & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Name")
                Col3Header = Application.Item(Session("Language") & " Parent Company")
                Col4Header = Application.Item(Session("Language") & " BusinessUnitName")
                objOrderBy = "SiteName Asc"
            End If


            If strAppName = "BusinessUnit" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' BusinessUnit shows its parent company and street address.
                PK1Column = strAppName & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Name")
                Col3Header = Application.Item(Session("Language") & " Parent Company")
                Col4Header = Application.Item(Session("Language") & " Street Address")
                objOrderBy = "BusinessUnitName Asc"
            End If


            If strAppName = "Organization" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                ' Organization and Department follow the Site layout: name, parent company and
                ' business unit, sorted by name.
                PK1Column = strAppName & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Name")
                Col3Header = Application.Item(Session("Language") & " Parent Company")
                Col4Header = Application.Item(Session("Language") & " BusinessUnitName")
                objOrderBy = "OrganizationName Asc"
            End If

            If strAppName = "Department" Then
                If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("SoftwareAssociationSearchEAModule")
                    Exit Sub
                End If

                PK1Column = strAppName & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
                Col1Header = Application.Item(Session("Language") & " ID")
                Col2Header = Application.Item(Session("Language") & " Name")
                Col3Header = Application.Item(Session("Language") & " Parent Company")
                Col4Header = Application.Item(Session("Language") & " Parent Business Unt")
                objOrderBy = "DepartmentName Asc"
            End If


            ' The grid is only built for a non-blank module name.
            If Trim(strAppName).Length <> 0 Then
                bizObject = CreateObject("EasyAccess.biz")

                ' The criteria, the column list, the row limit from Session("MaxRows") and the
                ' sort order are passed to EAGet, together with the caller's login type, login ID
                ' and session ID.
                rsData = bizObject.EAGet(strAppName, PK1Column, SearchCriteria, Session("MaxRows"), objOrderBy, Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The record count is read before the copy below. It becomes the total in the
                ' "Displaying x-y Of n" label.
                intRecordCount = rsData.RecordCount

                objDataSet = New Data.OleDb.OleDbDataAdapter
                objDataTable = New DataSet
                ' This Fill overload copies the ADO rows into a table named Results, which becomes
                ' Tables(0) for binding.
                objDataSet.Fill(objDataTable, rsData, "Results")

                'Binding Code Start here

                Datagrid2.Columns.Clear()

                ' Setting DataKeyField to C1 keeps each row's ID in DataKeys, so a clicked row can
                ' be mapped back to its record without reading cell text.
                Datagrid2.DataKeyField = "C1"

                ' The first column is a clickable link showing C1. A click raises the grid's item
                ' command with the name "C1_Click".
                objButtonColumn = New System.Web.UI.WebControls.ButtonColumn
                objButtonColumn.HeaderText = Col1Header
                objButtonColumn.DataTextField = "C1"
                objButtonColumn.CommandName = "C1_Click"
                objButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
                Datagrid2.Columns.Add(objButtonColumn)

                'column 2
                objColumn = New System.Web.UI.WebControls.BoundColumn
                ' The remaining three columns are plain bound columns over C2–C4, with headers
                ' from the branch chosen above.
                objColumn.HeaderText = Col2Header
                objColumn.DataField = "C2"
                Datagrid2.Columns.Add(objColumn)

                'Column 3
                objColumn = New System.Web.UI.WebControls.BoundColumn
                objColumn.HeaderText = Col3Header
                objColumn.DataField = "C3"
                Datagrid2.Columns.Add(objColumn)

                'Column 4
                objColumn = New System.Web.UI.WebControls.BoundColumn
                objColumn.HeaderText = Col4Header
                objColumn.DataField = "C4"
                Datagrid2.Columns.Add(objColumn)

                If Not IsNothing(Session("SoftwareAssociationsDatagrid2PageIndex")) Then
                    ' The stored page index is reapplied before binding. Search_Click resets it to
                    ' "0" for each new search.
                    Datagrid2.CurrentPageIndex = Session("SoftwareAssociationsDatagrid2PageIndex")
                End If

                Datagrid2.DataSource = objDataTable.Tables(0)
                ' With paging on, Items holds only the rows of the current page, so Items.Count
                ' below is the page size, not the total.
                Datagrid2.DataBind()

                ' An empty page hides both the page label and the grid.
                If Datagrid2.Items.Count = 0 Then
                    Me.PageLabel2.Visible = False
                    Me.Datagrid2.Visible = False

                    ' When the global criteria string starts with "1=2", the count label is left
                    ' blank instead of reading "No Search Results".
                    If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                        Me.NumFoundLabel2.Text = ""
                    Else
                        Me.NumFoundLabel2.Text = Application.Item(Session("Language") & " No Search Results")
                        Me.NumFoundLabel2.ForeColor = System.Drawing.Color.White
                    End If
                Else
                    ' The page number shown is one more than the zero-based index: index 1 of 3
                    ' pages reads "Viewing Page 2 Of 3".
                    Me.PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                    Me.PageLabel2.Visible = True
                    Me.PageLabel2.ForeColor = System.Drawing.Color.White
                    Me.Datagrid2.Visible = True

                    ' The range assumes 20 rows per page. On index 2 with 7 rows, nFrom = 3 * 20 -
                    ' 19 = 41 and nTo = 41 + 7 - 1 = 47. The constant must match the grid's page
                    ' size for the range to be correct.
                    nFrom = (Datagrid2.CurrentPageIndex + 1) * 20 - 19
                    nTo = nFrom + Datagrid2.Items.Count - 1

                    Me.NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & nFrom & "-" & nTo & " " & Application.Item(Session("Language") & " Of") & " " & intRecordCount

                    Me.NumFoundLabel2.ForeColor = System.Drawing.Color.White
                End If

                ' Disposes the adapter and releases the business object once binding is done.
                objDataSet.Dispose()
                bizObject = Nothing
            End If

            ' The saved highlight index is applied only when it is below the row count of this
            ' page, so SelectedItem exists before its colours are set. CInt raises an error for a
            ' non-numeric value.
            If Not IsNothing(Session("SoftwareHighlightedModuleAssociationID")) AndAlso CInt(Session("SoftwareHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
                Datagrid2.SelectedIndex = Session("SoftwareHighlightedModuleAssociationID")
                Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
                Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            End If

        End If

' Errors trapped above land here and end the method without a message, so the labels and grid keep
' whatever state they had reached.
ErrorHandler:
    End Sub

End Class
