' Shows and edits the custom request fields of the change record whose ID is held in the session
' key RecordLockChangeID. Each load first turns away contact logins and expired sessions, then
' fills the attribute-name list from predefined Change attributes once. On a first load with a
' selected attribute ID, it copies that attribute's row into the edit controls and stores its
' value as loaded. For a numeric change ID it counts related worklogs, impacted areas, tasks,
' approvals, finances, associations, attachments, audits and fields, and labels each navigation
' button with its count. It then sets the grid's filter criteria and page index in session, binds
' the grid and re-highlights the remembered row.
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Drawing

Partial Public Class ChangeAttributes
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs before Page_Load and only calls the empty designer hook above.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Order matters: the redirects come first, the lists are filled before translation and
    ''' dirty-data restore, and the criteria and page index are set before BindData, which must run
    ''' before a row can be highlighted.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ds As DataSet
        Dim row As DataRow
        Dim strChangeID As String

        ' When the Tracing session value is "False", any runtime error jumps to L0 at the end of
        ' this sub, so the rest of the load is skipped with no message; otherwise errors are
        ' raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Contact logins, plain or LDAP, are sent to the console page held in session before any
        ' data is loaded.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = "" ' reset

        ' A missing LoggedIn value is treated as an expired session, and SessionTimeout=True is
        ' passed on to the login page.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        If Not Page.IsPostBack Then LoadToolTips()


        ' The heading names the change only when a change ID is locked in session.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            AssetAttributeLabel.Text = "Service Request Fields for Change " & Session("RecordLockChangeID")
        Else
            AssetAttributeLabel.Text = "Service Request Fields"
        End If

        ' strChangeID feeds the record filters and the dirty-data check below; an empty string
        ' means no change is locked.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            strChangeID = Session("RecordLockChangeID")
        Else
            strChangeID = ""
        End If

        SetLoginView()

        ' The list is filled only while it is empty, so items kept from an earlier load are not
        ' added twice; the blank first item allows no selection.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")

            ' Reads each distinct predefined attribute name for the Change module in alphabetical
            ' order, using the name as both the item text and its value.
            Dim CO As Object = CreateObject("BizClass.NET")
            ds = CO.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Change' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each row In ds.Tables(0).Rows

                AttributesList.Items.Add(New ListItem(row("AttributeName").ToString, row("AttributeName").ToString))
            Next
            ds.Dispose()

        End If

        ' The values list gets a single empty entry only when it has no items.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' Translation runs only on a first load, and only when the session language is not
        ' English.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        'Restore dirty data if needed
        If Not Page.IsPostBack AndAlso (Not IsNothing(Session("RecordLockChangeID")) And Session("RecordLockChangeID") = strChangeID) Then
            ' strChangeID was copied from this same session key, so the equality holds and the
            ' restore runs on every first load that has a locked change.
            RestoreDirtyData()
        End If

        SetLoginView()

        Dim intAttributeID As Object
        ' A session attribute ID chooses which field row is opened for editing; on a postback the
        ' controls keep what the user typed.
        intAttributeID = Session("RecordLockChangeAttributeID")
        If Not intAttributeID Is Nothing And Not Page.IsPostBack Then

            Dim CO As Object = CreateObject("BizClass.NET")
            ' EAGet takes the table, the columns, a filter, a row limit, the sort column and the
            ' user context; the filter joins module, change ID and attribute ID, and if several
            ' rows matched, the last one would fill the controls.
            ds = CO.EAGet("Attribute", "*", "EAModule = 'Change' AND EAModuleID = " & strChangeID & " AND AttributeID = " & intAttributeID, 99999, "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each row In ds.Tables(0).Rows
                If Not IsDBNull(row("Attribute").ToString) Then
                    Attribute.Text = row("Attribute").ToString
                End If
                If Not IsDBNull(row("AttributeValue").ToString) Then
                    AttributeValueTextBox.Text = row("AttributeValue").ToString
                    ' The value as loaded, before any edit, is kept in session under
                    ' ChangeAttributeBeforeValue, replacing any earlier one.
                    Session.Remove("ChangeAttributeBeforeValue")
                    Session.Add("ChangeAttributeBeforeValue", AttributeValueTextBox.Text)
                End If


                If Not IsDBNull(row("AttributeID").ToString) Then
                    DBID.Text = row("AttributeID").ToString
                End If
                If Not IsDBNull(row("CreateDate").ToString) Then
                    SubmitDate.Text = row("CreateDate").ToString
                End If
                If Not IsDBNull(row("LastModifiedBy").ToString) Then
                    LastModifiedBy.Text = row("LastModifiedBy").ToString
                End If
                If Not IsDBNull(row("LastModifiedDate").ToString) Then
                    LastModifiedDate.Text = row("LastModifiedDate").ToString
                End If
                If Not IsDBNull(row("Submitter").ToString) Then
                    Submitter.Text = row("Submitter").ToString

                End If
                ' The save button caption becomes the text stored in Application state under the
                ' language name plus " Modify", e.g. "English Modify".
                SaveAttribute.Text = Application(Session("Language") & " Modify")
            Next
            ds.Dispose()

        End If

        'set worklog button
        If Not IsNothing(Session("RecordLockChangeID")) AndAlso IsNumeric(Session("RecordLockChangeID")) Then

            ' Each block from here fetches up to 999 related rows for the locked change; when any
            ' come back, the matching button turns bold dark blue and shows the count, and with
            ' zero rows its caption is left as it was.
            Dim CO As Object = CreateObject("BizClass.NET")
            ds = CO.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = Color.DarkBlue
                Worklogs.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ' Exactly one row picks the singular caption; with 3 rows and Language
                    ' "English", the text is "3 " followed by Application("English Worklogs").
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")
                End If
            End If
            ds.Dispose()
            ' The business object is released and a fresh one is created for each of the following
            ' queries.
            CO = Nothing


            'set impact area  button
            CO = CreateObject("BizClass.NET")
            ' Impacted areas are matched by module name and module ID rather than by a ChangeID
            ' column.
            ds = CO.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Areas")
                End If
            End If
            ds.Dispose()
            CO = Nothing

            'set task/activity
            CO = CreateObject("BizClass.NET")
            ds = CO.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                TasksButton.ForeColor = Color.DarkBlue
                TasksButton.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    TasksButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Task")
                Else
                    TasksButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Tasks")
                End If
            End If
            ds.Dispose()

            CO = Nothing

            'set approvals

            CO = CreateObject("BizClass.NET")
            ds = CO.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Color.DarkBlue
                Approvals.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                Else
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()

            CO = Nothing

            'set finances
            CO = CreateObject("BizClass.NET")
            ds = CO.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Color.DarkBlue
                Finances.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
                Else
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
                End If
            End If
            ds.Dispose()

            CO = Nothing

            'set associations
            CO = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: those this change points to and those
            ' pointing at this change.
            ds = CO.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()

            CO = Nothing

            CO = CreateObject("BizClass.NET")
            ds = CO.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()

            CO = Nothing


            'set audits
            CO = CreateObject("BizClass.NET")
            ' Audit rows store the record number in a column named ID, not EAModuleID.
            ds = CO.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = Color.DarkBlue
                Audit.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
                Else
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
                End If
            End If
            ds.Dispose()

            CO = Nothing


            CO = CreateObject("BizClass.NET")
            ' Counts every field already attached to this change, which labels the button for this
            ' same page.
            ds = CO.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Field")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Fields")
                End If
            End If
            ds.Dispose()

            CO = Nothing


        End If

        ' On the first load of the session, the grid criteria are seeded and AttributeInitialLoad
        ' is set; nothing in this method clears that flag again.
        If Not Page.IsPostBack And IsNothing(Session("AttributeInitialLoad")) Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Change' AND EAModuleID = " & strChangeID)
            Session.Add("AttributeInitialLoad", True)
        End If

        ' Whenever a change is locked, the grid criteria are rebuilt for it on every first load,
        ' replacing any stored criteria; a postback keeps them, so a grid click finds the row it shows.
        If Not Page.IsPostBack And Not (Trim(strChangeID).Length = 0) Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Change' AND EAModuleID = " & strChangeID)
        End If

        'datagrid paging
        If Not IsNothing(Session("ChangeAttributesPageIndex")) Then
            ' The saved page index is restored before binding, so the grid reopens on the page the
            ' user last viewed.
            DataGrid1.CurrentPageIndex = Session("ChangeAttributesPageIndex")
        End If
        ' Binding runs after the criteria and page index above have been set in session.
        BindData()

        ' The stored value is applied as the grid's SelectedIndex, a row position on the current
        ' page; SelectedItem exists only after binding, so this must follow BindData.
        If Not IsNothing(Session("HighlightedChangeAttributeID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedChangeAttributeID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White

        End If
' Error target for On Error GoTo; because the label sits at the end, an error skips all remaining
' steps of the load.
L0:
    End Sub

End Class
