' Loads the page that edits the phases of one project and shows that project's phase grid. A
' single Page_Load runs on every request: it checks the login, fills the status list, reads the
' project from Session("RecordLockProjectID") to label the page, and restores unsaved input. On
' first load only, it then fills the form from the phase in Session("RecordLockProjectPhaseID").
' Next it sets Session("ProjectPhaseSearchCriteria") and the saved page index, both of which must
' be in place before BindData runs. Finally it highlights the remembered grid row and counts
' records linked to the project to label the related-item links.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls

Partial Class ProjectPhases
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request. Form filling, tooltips and translation happen only on the first load,
    ''' while the grid criteria, data binding, highlighting and link counts are redone on every
    ''' postback as well.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim BookmarkID As Object
        Dim ProjectID
        Dim oPlaceHolder
        ' Error trapping is on only when Tracing is exactly "False". Any error then jumps to
        ' Err_Handler, which shows the error in a message box and skips the rest of the load. With
        ' any other value, errors surface.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler 'Turn off error Trapping if tracing is set to "True"
        ' Clears any message set on an earlier request, so only errors from this request are
        ' shown.
        ErrorMessage.Text = ""

        ' A stored locale is applied to the session only when it is present and not zero, which
        ' sets how dates and numbers are formatted in the fields below.
        If Not (IsNothing(Session("LCID"))) Then
            If Session("LCID") <> 0 Then Session.LCID = CType(Session("LCID"), Integer)
        End If
        ' Contact logins are sent to their console page before any data is read. Response.Redirect
        ' ends the request by raising ThreadAbortException, which Err_Handler ignores.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))
        ' A missing login flag means the session has expired, so the user is sent to the login
        ' page with SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        If Page.IsPostBack = False Then LoadToolTips()
        ' Translation runs only on the first load and only for a language other than English;
        ' comparing IsPostBack with 0 is the same as testing for False.
        If Session("Language") <> "English" And Page.IsPostBack = 0 Then Translate()
        '------------------------------------------------------------------------------------------
        'Populate Status drop-down through the new GetStatusList method
        '------------------------------------------------------------------------------------------
        Dim recSet As New ADODB.Recordset
        ' The list is fetched only while it has no items, so a list that is already filled is not
        ' read again. The leading blank item sits at index 0 and stands for no status.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            oPlaceHolder = CreateObject("EasyAccess.biz")
            recSet = oPlaceHolder.getStatusList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EOF = 0 means the recordset is not empty. With no rows, the list keeps only the
            ' blank item.
            If recSet.EOF = 0 Then
                recSet.MoveFirst()
                While Not recSet.EOF
                    ' Each status is used as both the shown text and the value, so SelectedValue
                    ' can be matched directly against the stored Status column.
                    Status.Items.Add(New ListItem(CType(recSet("Status").Value, String), CType(recSet("Status").Value, String)))
                    recSet.MoveNext()
                End While
            End If
            ' The recordset is closed and the component reference dropped before the same
            ' variables are reused for the next query.
            recSet.Close()
            oPlaceHolder = Nothing
        End If
        '------------------------------------------------------------------------------------------
        ' Code to support Record Locking
        ' Check for the presence of a Project ID. If it exists then load
        ' the values for that Project ID
        '------------------------------------------------------------------------------------------
        If Not (IsNothing(Session("RecordLockProjectID"))) Then
            ' Kept for the comparison with Session("ProjectID") that decides whether unsaved input
            ' is restored.
            ProjectID = Session("RecordLockProjectID")
            oPlaceHolder = CreateObject("EasyAccess.biz")
            ' Single quotes in the ID are doubled so it stays inside the quoted literal of the
            ' filter.
            recSet = oPlaceHolder.EAGet("Project", "ProjectName", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 9999, "ProjectID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If recSet.EOF = 0 Then
                ' The caption text is looked up in Application by language plus phrase. For
                ' Language "English" the key is "English Phases for Project", and the project name
                ' is appended after a space.
                ProjectLabel.Text = Application.Item(Session("Language") & " Phases for Project") & " " & recSet("ProjectName").Value
            End If
            recSet.Close()
            oPlaceHolder = Nothing
        Else
            ' An empty string means restoration only matches when Session("ProjectID") is also
            ' empty.
            ProjectID = ""
        End If
        '------------------------------------------------------------------------------------------
        ' Restoration of "dirty data" on behalf of new users
        '------------------------------------------------------------------------------------------
        If (Page.IsPostBack = False) Then
            ' Saved input is restored only on the first load, and only when it belongs to the
            ' project now shown. Because it runs before the phase record is read, database values
            ' later overwrite restored values for every non-null column.
            If Not (IsNothing(Session("ProjectID"))) And Session("ProjectID") = ProjectID Then
                RestoreDirtyData()
            End If
        End If
        '--------------------------------------------------------------
        ' End of restoration of dirty data
        '--------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        ' Code to get the selected record from the Project List Page
        ' and load the form with the appropriate values
        '------------------------------------------------------------------------------------------
        If (BookmarkID Is Nothing) Then
            'this code allows us to override the bookmark with the session("RecordLockProjectPhaseID")
            BookmarkID = Session("RecordLockProjectPhaseID")

        End If
        ' By this point BookmarkID holds Session("RecordLockProjectPhaseID"). The record is read
        ' only on the first load, so the user's edits in the controls survive postbacks.
        If Not (BookmarkID Is Nothing) And Not Page.IsPostBack Then
            oPlaceHolder = CreateObject("EasyAccess.biz")
            ' All columns of the phase are fetched, with the ID quoted the same way as the project
            ' filter above.
            recSet = oPlaceHolder.EAGet("ProjectPhase", "*", "ProjectPhaseID = '" & Replace(BookmarkID, "'", "''") & "'", 9999, "ProjectID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If recSet.EOF = 0 Then
                ' The loaded record's ID is kept in DBID so the form is tied to that phase.
                DBID.Text = BookmarkID
                If IsDBNull(recSet("PhaseName").Value) = False Then
                    Name.Text = recSet("PhaseName").Value
                    ' Remove before Add replaces any name left from an earlier phase, keeping the
                    ' name exactly as it was loaded.
                    Session.Remove("OriginalPhaseName")
                    Session.Add("OriginalPhaseName", Name.Text)
                End If
                ' Each column is copied only when it is not DBNull. A null leaves the control as
                ' it was, either empty or holding restored input.
                If IsDBNull(recSet("Description").Value) = False Then Description.Text = recSet("Description").Value
                If IsDBNull(recSet("Sequence").Value) = False Then Sequence.Text = recSet("Sequence").Value
                If IsDBNull(recSet("Duration").Value) = False Then Duration.Text = recSet("Duration").Value
                If IsDBNull(recSet("ProjectedCost").Value) = False Then ProjectedCost.Text = recSet("ProjectedCost").Value
                If IsDBNull(recSet("CurrentCost").Value) = False Then CurrentCost.Text = recSet("CurrentCost").Value
                If IsDBNull(recSet("ActualCost").Value) = False Then ActualCost.Text = recSet("ActualCost").Value
                If IsDBNull(recSet("PercentageCompleted").Value) = False Then PercentageCompleted.Text = recSet("PercentageCompleted").Value
                If IsDBNull(recSet("ProposedStart").Value) = False Then ProposedStart.Text = recSet("ProposedStart").Value
                If IsDBNull(recSet("ActualStart").Value) = False Then ActualStart.Text = recSet("ActualStart").Value
                If IsDBNull(recSet("ProposedEnd").Value) = False Then ProposedEnd.Text = recSet("ProposedEnd").Value
                If IsDBNull(recSet("ActualEnd").Value) = False Then ActualEnd.Text = recSet("ActualEnd").Value
                If IsDBNull(recSet("Deadline").Value) = False Then Deadline.Text = recSet("Deadline").Value
                If IsDBNull(recSet("Tier1").Value) = False Then Tier1.Text = recSet("Tier1").Value
                If IsDBNull(recSet("Tier2").Value) = False Then Tier2.Text = recSet("Tier2").Value
                If IsDBNull(recSet("Tier3").Value) = False Then Tier3.Text = recSet("Tier3").Value
                If IsDBNull(recSet("Tier4").Value) = False Then Tier4.Text = recSet("Tier4").Value
                If IsDBNull(recSet("ProjectPhaseCategorizationID").Value) = False Then ProjectPhaseCategorizationID.Text = recSet("ProjectPhaseCategorizationID").Value
                If IsDBNull(recSet("Status").Value) = False Then
                    'If this was invoked by recordlock there was no blank added above, so check to add it here
                    If Status.Items.Count < 1 Then
                        Status.Items.Add("")
                    End If
                    ' Starting from the blank item means a later selection only changes the index
                    ' when a matching value is found.
                    Status.SelectedIndex = 0 'set to blank
                    ' This selects the matching entry, adding the stored status when it is missing
                    ' from the fetched list, so it still shows and the blank entry is kept.
                    If Status.Items.FindByValue(CType(recSet("Status").Value, String)) Is Nothing Then Status.Items.Add(CType(recSet("Status").Value, String))
                    ' This cannot fail, because the value was added to the list just above if it
                    ' was missing.
                    Status.SelectedValue = CType(recSet("Status").Value, String)
                End If
                If IsDBNull(recSet("Comments").Value) = False Then Comments.Text = recSet("Comments").Value
                ' Loading an existing record switches the button caption to the localized "Modify"
                ' text.
                Save.Text = Application.Item(Session("Language") & " Modify")
            End If
            recSet.Close()
            oPlaceHolder = Nothing
        End If
        '------------------------------------------------------------------------------------------
        ' Project Defaults
        ' Set the fields to the defaults for the Project
        '------------------------------------------------------------------------------------------
        If Not Page.IsPostBack AndAlso Tier1.Text = "" Then Tier1.Text = Session("ProjectTier1")
        ' The initial-load flag makes this block run once per session, since the flag is added and
        ' never removed here.
        If Not (Page.IsPostBack) And IsNothing(Session("ProjectPhaseInitialLoad")) Then
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "ProjectID = " & Session("RecordLockProjectID"))
            Session.Add("ProjectPhaseInitialLoad", True)
        End If
        ' The criteria are rebuilt on every request. With project ID 42 the filter is "ProjectID =
        ' 42". With no project it is "1=2", which no row satisfies, so the grid binds empty.
        If Not (IsNothing(Session("RecordLockProjectID"))) Then
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "ProjectID = " & Session("RecordLockProjectID"))
        Else
            Session.Remove("ProjectPhaseSearchCriteria")
            Session.Add("ProjectPhaseSearchCriteria", "1=2")
        End If
        If Not (IsNothing(Session("ProjectPhasePageIndex"))) Then
            ' The saved page index is set before binding, so the grid shows the page last viewed.
            DataGrid1.CurrentPageIndex = Session("ProjectPhasePageIndex")
        End If
        ' Binding must follow the criteria and page index set above, and precede the highlight
        ' check that reads DataGrid1.Items.Count.
        BindData()
        ' The stored row index is used only if it exists on the current page. For example, index 5
        ' with 3 rows shown is skipped, so SelectedItem is never read for a row that is not there.
        ' AndAlso avoids the conversion when nothing is stored.
        If Not (IsNothing(Session("HighlightedProjectPhaseID"))) AndAlso CInt(Session("HighlightedProjectPhaseID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedProjectPhaseID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            ' A highlighted row means a record is being edited, so the caption becomes "Modify" on
            ' postbacks too.
            Save.Text = Application.Item(Session("Language") & " Modify")
        End If


        If Not (IsNothing(Session("RecordLockProjectID"))) Then
            ' Counts run only for a numeric ID, because the ID is written unquoted into each
            ' filter below.
            If IsNumeric(Session("RecordLockProjectID")) Then
                Dim dsRowCount As New DataSet
                ' This component returns a DataSet, so counts come from Tables(0).Rows.Count; a
                ' new instance is created for each query.
                oPlaceHolder = CreateObject("BizClass.NET")
                'For WorkLog Count
                dsRowCount = oPlaceHolder.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' A link is restyled only when at least one record exists; with zero it keeps its
                ' default text and look. Exactly 1 uses the singular label, so 3 rows read as "3
                ' Worklogs" in the session's language.
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Worklog.ForeColor = Color.DarkBlue
                    Worklog.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        Worklog.Text = dsRowCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        Worklog.Text = dsRowCount.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing
                oPlaceHolder = CreateObject("BizClass.NET")
                'For Resource Count
                dsRowCount = oPlaceHolder.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Color.DarkBlue
                    Components.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        ' Unlike the work log label, this text is fixed English with two spaces
                        ' after the number.
                        Components.Text = dsRowCount.Tables(0).Rows.Count & "  Resource"
                    Else
                        Components.Text = dsRowCount.Tables(0).Rows.Count & "  Resources"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing

                oPlaceHolder = CreateObject("BizClass.NET")
                'For Phase Count
                dsRowCount = oPlaceHolder.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Inventory.ForeColor = Color.DarkBlue
                    Inventory.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        ' The phase count for the project is shown on the Inventory link.
                        Inventory.Text = dsRowCount.Tables(0).Rows.Count & "  Phase"
                    Else
                        Inventory.Text = dsRowCount.Tables(0).Rows.Count & "  Phases"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing

                oPlaceHolder = CreateObject("BizClass.NET")
                'For Item Count
                dsRowCount = oPlaceHolder.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Financing.ForeColor = Color.DarkBlue
                    Financing.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        ' The item count for the project is shown on the Financing link.
                        Financing.Text = dsRowCount.Tables(0).Rows.Count & "  Item"
                    Else
                        Financing.Text = dsRowCount.Tables(0).Rows.Count & "  Items"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing
                oPlaceHolder = CreateObject("BizClass.NET")
                '----------------------------------------------------------------
                'For Attachment Count
                '----------------------------------------------------------------
                dsRowCount = oPlaceHolder.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = Color.DarkBlue
                    Attachments.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Attachment"
                    Else
                        Attachments.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Attachments"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing

                '-------------------------------------------------------------
                'Association Code
                '-------------------------------------------------------------
                oPlaceHolder = CreateObject("BizClass.NET")
                ' Associations are counted in both directions: where the project is the source
                ' module and where it is the associated module.
                dsRowCount = oPlaceHolder.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Color.DarkBlue
                    Associations.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        Associations.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Association"
                    Else
                        Associations.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Associations"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing

                '-------------------------------------------------------------
                'Dependency Code
                '-------------------------------------------------------------
                oPlaceHolder = CreateObject("BizClass.NET")
                ' Only dependencies whose source module is this project are counted.
                dsRowCount = oPlaceHolder.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsRowCount.Tables(0).Rows.Count > 0 Then
                    Dependencies.ForeColor = Color.DarkBlue
                    Dependencies.Font.Bold = True
                    If dsRowCount.Tables(0).Rows.Count = 1 Then
                        Dependencies.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Dependency"
                    Else
                        Dependencies.Text = dsRowCount.Tables(0).Rows.Count & "  " & "Dependencies"
                    End If
                End If
                dsRowCount.Dispose()
                oPlaceHolder = Nothing


            End If
        End If
        ' This stops the normal path from falling into Err_Handler, which shows the error.
        Exit Sub
Err_Handler:
        ' A ThreadAbortException comes from Response.Redirect ending the request, so it is not
        ' shown as an error; any other trapped error is displayed through ShowMessage.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
