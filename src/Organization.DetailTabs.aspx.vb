' Switches which detail tab is shown and reloads the shared grid for it. Each tab handler shows
' its own controls and hides the others' controls. It disables its own tab button so the disabled
' button marks the active tab, and re-enables the other tab buttons. It stores the tab name under
' the session key "OrganizationDatagridType", clears the saved page index and highlighted row, and
' then calls BindData with that stored name. Later postbacks, such as the attribute reset, can
' read the same key to rebind the current tab. Two more handlers only redirect to other pages.
Imports System.Drawing
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Class f
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Associations has no input controls of its own, so this handler only resets grid state and
    ''' rebinds.
    ''' </summary>
    Private Sub ShowAssociations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAssociations.Click
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Associations")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        ' Unlike the other tab handlers, this one also drops the saved sort column, order and
        ' column number, so the associations grid starts with no remembered sort.
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session.Item("OrganizationDatagridType"))
    End Sub

    Private Sub JournalEntriesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalEntriesButton.Click

        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        ' The disabled button acts as the marker for the active tab; the attributes and
        ' attachments buttons are re-enabled below so the user can switch away.
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = True

        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "JournalEntries")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        ' Paging and highlight state are cleared before binding, so the new grid opens on its
        ' first page with no row selected.
        BindData(Session.Item("OrganizationDatagridType"))

        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveAttribute.Visible = False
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

    End Sub

    Private Sub AttributesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesButton.Click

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
        SaveAttribute.Visible = True
        ' SaveAttribute is re-enabled here, unlike the other controls, whose Enabled state is left
        ' as it was.
        SaveAttribute.Enabled = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        AttributesButton.Enabled = False

        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Attributes")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        BindData(Session.Item("OrganizationDatagridType"))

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
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click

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
        SaveAttribute.Visible = False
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

        ' The attachment controls are made visible before the grid is rebound, the reverse of the
        ' order in the other two handlers.
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Attachments")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        BindData(Session.Item("OrganizationDatagridType"))

    End Sub

    ''' <summary>
    ''' Empties the attribute inputs and the saved attribute session values, refills the attribute
    ''' dropdown from the data component, resets the button captions, and rebinds whatever tab type
    ''' is in session.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click
        ' Errors jump to Err_Handler only when tracing is "False". The label sits at the end, so a
        ' failure silently skips every remaining step. With tracing on, no handler is set and
        ' errors surface normally.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim AttributesRecordset As New ADODB.Recordset

        'The following lines of code reload the Attribute dropdown menu items
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        AttributesList.Items.Clear()
        Attribute.Text = ""
        AttributeValue.Text = ""
        ValuesList.Items.Clear()

        Session.Remove("OrganizationAttribute")
        Session.Remove("OrganizationValuesList")
        Session.Remove("OrganizationAttributesList")
        Session.Remove("OrganizationAttributeValue")

        Session.Remove("OrganizationPageIndex")
        Session.Remove("HighlightedOrganizationDatagridID")

        ' The list was emptied just above, so this branch always runs and the dropdown is always
        ' reloaded.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            ' A blank entry goes first so that no attribute appears chosen after the reset.
            AttributesList.Items.Add(" ")

            Dim EasyAccess As Object
            EasyAccess = CreateObject("EasyAccess.biz")

            ' The query uses the current login type, login ID and session ID, and names each
            ' attribute once in alphabetical order.
            AttributesRecordset = EasyAccess.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With ADO, calling MoveFirst on an empty recordset raises an error. Checking EOF
            ' first lets an empty result leave just the blank entry.
            If AttributesRecordset.EOF() = False Then
                AttributesRecordset.MoveFirst()

                Do While AttributesRecordset.EOF = False
                    'Add the AttributeName to the AttributesList dropdown list
                    AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(AttributesRecordset.Fields("AttributeName").Value, AttributesRecordset.Fields("AttributeName").Value))
                    AttributesRecordset.MoveNext()
                Loop

            End If

            ' The recordset is closed only on the normal path; an error before this point jumps
            ' straight to Err_Handler.
            AttributesRecordset.Close()

            EasyAccess = Nothing
        End If

        ' ValuesList was cleared above, so it always gets one empty item here.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' Captions come from application-level strings keyed by language plus phrase. For example,
        ' a language of "English" looks up "English Save Attribute".
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        ' Delete stays disabled until an attribute is chosen again, since the reset leaves nothing
        ' selected.
        DeleteAttribute.Enabled = False
        ' The grid is rebound using the tab type stored by the last tab handler, so the current
        ' tab stays in place.
        BindData(Session.Item("OrganizationDatagridType"))
' Shared exit point for the error jump set above; any error is discarded with no message.
Err_Handler:

    End Sub

    Private Sub ContactConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        ' Leaves this page without saving any pending input.
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
