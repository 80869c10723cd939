' Handles the clicks that drive the related-records area of the business unit page. Each list
' button stores its list kind in Session("BusinessUnitDatagridType") and clears the grid's
' highlight, page index and, for most kinds, its sort settings. It then calls BindData with that
' kind, so BindData renders whatever the session now says. The journal, attribute and attachment
' buttons also show one editing panel, hide the other two and disable their own button. Deleting a
' journal entry goes through a late-bound "EasyAccess.biz" object and then rebinds the current
' list.
Imports System
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Web.Mail

Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

    Private Sub DeleteJournalEntryYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryYes.Click

        ' When Session("Tracing") is "False", any run-time error jumps to MyErrorHandler, which
        ' ends the sub with nothing shown; for any other value no handler is set and errors
        ' surface normally.
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        ' A session with no LoggedIn value is sent to the login page, flagged as a timeout, before
        ' anything is deleted.
        If Session("LoggedIn") Is Nothing Then

            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If

        Dim Result As String
        Dim SearchCriteriaRecordSet As ADODB.Recordset
        Dim bizObject As Object
        Dim SearchCriteria As String

        SearchCriteriaRecordSet = New ADODB.RecordsetClass()
        ' The filter is built from the journal entry ID and business unit ID held in session, e.g.
        ' IDs 42 and 7 give "JournalEntryID = 42 And EAModuleID = 7 And EAModule =
        ' 'BusinessUnit'", which limits the delete to that entry of this business unit.
        SearchCriteria = "JournalEntryID = " & Session("RecordLockBusinessUnitJournalEntryID") & " And EAModuleID = " & Session("RecordLockBusinessUnitID") & " And EAModule = 'BusinessUnit'"
        ' CreateObject returns a late-bound object, so EADelete and its arguments are resolved
        ' only at run time.
        bizObject = CreateObject("EasyAccess.biz")

        ' Besides the table name and filter, the caller's login type, login ID and the ASP.NET
        ' session ID are passed to the business object.
        Result = bizObject.EADelete("JournalEntry", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing

        ' Dropping the stored entry ID keeps later clicks from pointing at the deleted row, and
        ' clearing highlight and page index makes the rebound grid start on its first page with
        ' nothing selected.
        Session.Remove("RecordLockBusinessUnitJournalEntryID")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")

        ' Captions come from Application state keyed by language plus label, e.g.
        ' Session("Language") = "English" looks up "English Delete Entry"; all three delete
        ' controls are then disabled because no entry is selected.
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

        ' The entry text is emptied and the save caption reset so the next save is not tied to the
        ' deleted entry.
        JournalEntry.Text = ""
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")

        ' Rebinding with the stored list kind refreshes the grid without the deleted row.
        BindData(Session("BusinessUnitDatagridType"))

' Both the normal path and the error path end here; nothing runs after the label.
MyErrorHandler:

    End Sub


    ''' <summary>
    ''' Switches the grid to open incidents; the other Show handlers below follow the same steps and
    ''' differ only in the list kind they store.
    ''' </summary>
    Private Sub ShowOpenIncidents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowOpenIncidents.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Open Incidents")
        ' Highlight, page index and all three sort keys are cleared so a sort column or page
        ' number from the previous list is not applied to the new list's columns.
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")


        ' BindData gets the value just stored, so the session and the rendered grid agree.
        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Same reset-and-rebind steps, storing "Change Requests".
    ''' </summary>
    Private Sub ShowChangeRequests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowChangeRequests.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Change Requests")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")


        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Same reset-and-rebind steps, storing "Projects".
    ''' </summary>
    Private Sub ShowProjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowProjects.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Projects")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")

        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Same reset-and-rebind steps, storing "Audit".
    ''' </summary>
    Private Sub ShowAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAudit.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Audit")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")


        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Same reset-and-rebind steps, storing "Assets".
    ''' </summary>
    Private Sub ShowAssets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAssets.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Assets")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")


        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub


    ''' <summary>
    ''' Copies the chosen predefined value into the value text box; the null check covers a postback
    ''' with no item selected.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        If Not IsNothing(ValuesList.SelectedItem) Then

            AttributeValue.Text = ValuesList.SelectedItem.Text

        End If

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Same reset-and-rebind steps, storing "Associations".
    ''' </summary>
    Private Sub ShowAssociations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Associations")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("BusinessUnitSearchSortColumn")
        Session.Remove("BusinessUnitSearchSortOrder")
        Session.Remove("BusinessUnitSearchSortColumnNumber")

        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Shows the journal controls, hides the attribute and attachment controls and disables this
    ''' button while its panel is open; unlike the Show handlers it leaves the sort keys in session.
    ''' </summary>
    Private Sub JournalEntriesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JournalEntriesButton.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        ' Disabling this button and enabling the other two panel buttons keeps exactly one panel
        ' button unavailable, the one for the panel on screen.
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True
        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "JournalEntries")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")

        BindData(Session("BusinessUnitDatagridType"))

        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveBusinessUnitAttribute.Visible = False
        ClearAttribute.Visible = False
        DeleteAttribute.Visible = False
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False
        AttributesButton.Enabled = True

        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False

        Attachments.Enabled = True

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Mirrors the journal handler for the attribute panel: the attribute inputs and their delete
    ''' controls are shown and the other two panels are hidden.
    ''' </summary>
    Private Sub AttributesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesButton.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True
        SelectPreDefinedAttributeLabel.Visible = True
        OrLabel.Visible = True
        CreateNewAttributeLabel.Visible = True
        AttributesList.Visible = True
        ValuesList.Visible = True
        AttributeValue.Visible = True
        Attribute.Visible = True
        SaveBusinessUnitAttribute.Visible = True
        ' The save button is re-enabled each time the panel opens.
        SaveBusinessUnitAttribute.Enabled = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        AttributesButton.Enabled = False

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attributes")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")

        BindData(Session("BusinessUnitDatagridType"))

        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False

        Attachments.Enabled = True

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Mirrors the other panel handlers for attachments: only the upload, comment, view and delete
    ''' controls stay visible.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True
        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveBusinessUnitAttribute.Visible = False
        ClearAttribute.Visible = False
        DeleteAttribute.Visible = False
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False
        AttributesButton.Enabled = True
        FileInput.Visible = True
        AddAttachment.Visible = True
        DeleteAttachment.Visible = True
        DeleteYes.Visible = True
        DeleteNo.Visible = True
        ShowAttachment.Visible = True
        SaveToDisk.Visible = True
        AttachmentComments.Visible = True
        AttachmentComment.Visible = True

        Attachments.Enabled = False

        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attachments")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")


        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Resets the attribute form to a blank state and rebinds the list that is already showing.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click

        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        ' The count checks guard Items(0), which would fail on an empty list; the first item's
        ' text is blanked and selected so the list reads as empty without losing its other
        ' entries.
        If AttributesList.Items.Count > 0 Then

            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0

        End If

        If ValuesList.Items.Count > 0 Then

            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0

        End If


        ' Both text boxes are emptied and the captions reset, so the next save creates a new
        ' attribute rather than updating one.
        Attribute.Text = ""
        AttributeValue.Text = ""

        SaveBusinessUnitAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttributeNo.Enabled = False
        DeleteAttributeYes.Enabled = False

        ' The session keys that hold the attribute form's state are removed, and delete is
        ' disabled until an attribute is chosen again.
        Session.Remove("BusinessUnitAttribute")
        Session.Remove("BusinessUnitValuesList")
        Session.Remove("BusinessUnitAttributesList")
        Session.Remove("BusinessUnitAttributeValue")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        DeleteAttribute.Enabled = False

        ' The stored list kind is reused, so the grid stays on the same list but returns to its
        ' first page with no highlighted row.
        BindData(Session("BusinessUnitDatagridType"))

MyErrorHandler:

    End Sub

    ''' <summary>
    ''' Navigates straight to the contact console, with no login check or error handler in this sub.
    ''' </summary>
    Private Sub ContactConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactConsole.Click

        Response.Redirect("ContactManagementConsole.aspx")

    End Sub

    ''' <summary>
    ''' Navigates straight to the help console, also without a login check or error handler.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub
End Class
