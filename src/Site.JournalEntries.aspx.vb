' These Site page handlers drive the attribute and journal entry sections. They delete an
' attribute, fill the predefined values list for a chosen attribute, save or update a journal
' entry, and switch the grid between attribute and journal entry views. State is shared through
' Session: RecordLockSiteID identifies the site, RecordLockSiteAttributeID and
' RecordLockSiteJournalEntryID identify selected child rows, and SiteDatagridType tells BindData
' which grid to draw. The highlight, page and sort keys are cleared whenever the grid content
' changes. All data access goes through a late-bound "EasyAccess.biz" object created for each
' call.
Imports System.Web.Mail
Imports System.Web.UI

Imports System.Web
Imports ADODB

Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.HtmlTextWriter
Imports System.Security.Permissions

Partial Public Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the user confirms an attribute delete. It removes the attribute row matching the
    ''' locked attribute ID, the locked site ID and module 'Site', then resets the attribute
    ''' controls and redraws the grid.
    ''' </summary>
    Private Sub DeleteAttributeYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click

        ' Errors are trapped only when Tracing is "False"; otherwise they propagate so they can be
        ' seen. Err_Handler shows the error text, and a trapped error skips the rest of the handler.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' A missing LoggedIn value means the session has expired. Redirect with no second argument
        ' ends the response, so the rest of the handler does not run.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Criteria As String
        Dim CriteriaValues As String
        Dim idoEA As Object
        Dim rdoEA As New ADODB.Recordset

        '*********************************************************************************
        'Delete the Attribute
        '*********************************************************************************
        Criteria = "AttributeID = " & Session("RecordLockSiteAttributeID") & " And EAModuleID = " & Session("RecordLockSiteID") & " And EAModule = 'Site'"
        ' EADelete receives the table name, a where-style criteria string, and the caller's login
        ' type, login ID and ASP.NET session ID.
        idoEA = CreateObject("EasyAccess.biz")
        CriteriaValues = idoEA.EADelete("Attribute", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        idoEA = Nothing

        ClearDirtyData()
        ' Captions come from Application, keyed by the session language, a space and the English
        ' phrase.
        SaveAttribute.Text = Application(Session("Language") & " Save Attribute")
        ' The highlighted row, locked attribute ID and page index referred to the deleted row, so
        ' they are dropped before BindData redraws the grid type still held in SiteDatagridType.
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("RecordLockSiteAttributeID")
        Session.Remove("SitePageIndex")
        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        ' Disabling Yes and No ends the confirmation so it cannot be answered twice.
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False
        BindData(Session("SiteDatagridType"))

        Exit Sub

Err_Handler:
        ' Builds a client-side VBScript MsgBox. Double quotes in the error text are doubled to
        ' stay inside the VBScript string literal, and CR and LF become spaces so the statement
        ' stays on one line. For example, Bad "id" becomes Bad ""id"".
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Cancels the attribute delete confirmation by restoring the delete button caption and
    ''' enabling it again; no data is touched.
    ''' </summary>
    Private Sub DeleteAttributeNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Loads the chosen attribute into the modify section and lists its predefined values.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AttributeVal As Object
        Dim SelectedAttribute As Object
        Dim bizObject As Object
        Dim rdoEA As New ADODB.Recordset

        ' Only an item with a non-blank value is loaded. A blank value takes the Else branch,
        ' which empties the modify fields and changes the save caption to Modify Attribute.
        If IsNothing(AttributesList.SelectedItem.Text) = False And Trim(AttributesList.SelectedItem.Value).Length <> 0 Then

            '*********************************************************************************
            'Display the selected Attribute in the modify section.
            'Attribute values are retrieved, if there are any,
            'and displayed in the Values list.
            '*********************************************************************************
            SelectedAttribute = AttributesList.SelectedItem.Value
            AttributeVal = AttributesList.SelectedItem.Text

            Me.Attribute.Text = Trim(AttributeVal)
            ValuesList.Items.Clear()
            ' The blank first entry lets the user pick no predefined value.
            ValuesList.Items.Add(" ")

            'Retrieve the AttributeValues
            bizObject = CreateObject("EasyAccess.biz")
            ' Matches AttributeName against the selected item's value, with single quotes doubled
            ' inside the criteria string, so O'Neil becomes O''Neil.
            rdoEA = bizObject.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(CStr(SelectedAttribute)), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rdoEA.EOF Then
                While Not rdoEA.EOF

                    ' Each row becomes a list item that shows AttributeValue and carries
                    ' PreDefinedAttributeID as its value.
                    ValuesList.Items.Add(New System.Web.UI.WebControls.ListItem(rdoEA.Fields("AttributeValue").Value, rdoEA.Fields("PreDefinedAttributeID").Value))
                    rdoEA.MoveNext()
                End While
            End If

            ' The recordset is closed on both the empty and the non-empty path.
            rdoEA.Close()
            bizObject = Nothing

            AttributeValue.Text = ""
            SaveAttribute.Text = Application(Session("Language") & " Save Attribute")

        Else
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application(Session("Language") & " Modify Attribute")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' The site name is HTML-encoded, so any markup in it shows as text in the header.
        Label1.Text = Application(Session("Language") & " Site") & " " & Server.HtmlEncode(Name.Text)

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Switches the grid to attributes. Highlight, page and sort keys are removed so values left
    ''' over from the previous grid type are not applied to the attribute grid.
    ''' </summary>
    Private Sub ShowAttributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Session.Remove("SiteDatagridType")
        Session.Add("SiteDatagridType", "Attributes")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")
        Session.Remove("SiteSearchSortColumn")
        Session.Remove("SiteSearchSortOrder")
        Session.Remove("SiteSearchSortColumnNumber")
        BindData(Session("SiteDatagridType"))

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Inserts a new journal entry for the locked site, or updates the locked entry when one is
    ''' selected, then resets the page to the journal view.
    ''' </summary>
    Private Sub SaveJournal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveJournal.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim bizObject As Object
        Dim rdoEA As Object

        ' Blank or whitespace-only text shows an information message and exits, so the test that
        ' follows always passes once execution reaches it.
        If Trim(JournalEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Journal Entry") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(JournalEntry.Text) <> "" Then

            ' Each slot holds a "Column = value" string for EASave or EAUpdate. Slots 0 to 6 are
            ' filled for an insert and slots 0 to 8 for an update; the rest stay Nothing.
            Dim Criteria(255) As Object
            Dim journalNow As Date = Date.Now
            ' Date parts are not zero-padded: 5 March 2024 at 9:07:03 gives "2024-3-5 9:7:3". Hour
            ' runs from 0 to 23.
            Dim JournalEntryDate As String = CStr(Year(journalNow)) & "-" & CStr(Month(journalNow)) & "-" & CStr(Day(journalNow)) & " " & CStr(Hour(journalNow)) & ":" & CStr(Minute(journalNow)) & ":" & CStr(Second(journalNow))

            Criteria(0) = "EAModuleID = " & Session("RecordLockSiteID")

            ' Single quotes in the entry are doubled so the text stays inside the quoted value.
            Criteria(1) = "JournalEntry = '" & Replace(JournalEntry.Text, "'", "''") & "'"
            Criteria(1) = Replace(Criteria(1), ";", ";")
            Criteria(2) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"

            ' The entry date and creation date share the same timestamp.
            Criteria(3) = "JournalEntryDate = '" & JournalEntryDate & "'"
            Criteria(4) = "CreateDate = '" & JournalEntryDate & "'"
            Criteria(5) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Criteria(6) = "EAModule = 'Site'"

            ' With no locked journal entry ID, a new row is saved and JournalEntryID is passed as
            ' the key column.
            If IsNothing(Session("RecordLockSiteJournalEntryID")) Then
                '*********************************************************************************
                'Save the JournalEntry
                '*********************************************************************************
                bizObject = CreateObject("EasyAccess.biz")
                rdoEA = bizObject.EASave("JournalEntry", "JournalEntryID", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

            Else
                '*********************************************************************************
                'Update the JournalEntry
                '*********************************************************************************
                Criteria(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                ' Only updates record who last changed the entry and when, using the same
                ' timestamp as the other fields.
                Criteria(8) = "LastModifiedDate = '" & JournalEntryDate & "'"

                ' The session value is converted to Long. A non-numeric value raises an error,
                ' which goes to Err_Handler when trapping is on.
                Dim JournalEntryID As Long = Session("RecordLockSiteJournalEntryID")
                bizObject = CreateObject("EasyAccess.biz")
                rdoEA = bizObject.EAUpdate(JournalEntryID, "JournalEntry", "JournalEntryID = " & Session("RecordLockSiteJournalEntryID"), Replace(Session("LoginID"), "'", "''"), Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

            End If

        End If

        ' After a save, the journal input is cleared and enabled. The attribute and attachment
        ' controls are hidden and their section buttons enabled, while the journal button is
        ' disabled because that view is current.
        JournalEntry.Text = ""
        JournalEntry.Enabled = True
        SaveJournal.Text = Application(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntry.Text = Application(Session("Language") & " Delete Entry")
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        ' Pre-Defined Attributes section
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
        ' Attachments section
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

        ' Removing the locked journal entry ID makes the next save an insert. The grid type is
        ' then set to JournalEntries and rebound so the saved entry appears.
        Session.Remove("RecordLockSiteJournalEntryID")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")
        Session.Remove("SiteDatagridType")
        Session.Add("SiteDatagridType", "JournalEntries")

        BindData(Session("SiteDatagridType"))

        Label1.Text = "Site " & Server.HtmlEncode(Name.Text)

        Exit Sub

Err_Handler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Switches the grid to journal entries and clears the same highlight, page and sort keys as
    ''' the attributes switch, for the same reason.
    ''' </summary>
    Private Sub ShowJournalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowJournalEntries.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Session.Remove("SiteDatagridType")
        Session.Add("SiteDatagridType", "JournalEntries")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")
        Session.Remove("SiteSearchSortColumn")
        Session.Remove("SiteSearchSortOrder")
        Session.Remove("SiteSearchSortColumnNumber")
        BindData(Session("SiteDatagridType"))

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' First step of a journal entry delete: the button caption becomes the localized "Are You
    ''' Sure?", and the button stays disabled while Yes and No wait for an answer.
    ''' </summary>
    Private Sub DeleteJournalEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntry.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        DeleteJournalEntry.Text = Application(Session("Language") & " Are You Sure?")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryNo.Enabled = True
        DeleteJournalEntryYes.Enabled = True

        Exit Sub

Err_Handler:
    End Sub

    ''' <summary>
    ''' Cancels the journal entry delete confirmation and returns the buttons to their normal state
    ''' without touching the entry.
    ''' </summary>
    Private Sub DeleteJournalEntryNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteJournalEntryNo.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        DeleteJournalEntry.Text = Application(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = True
        DeleteJournalEntryNo.Enabled = False
        DeleteJournalEntryYes.Enabled = False

        Exit Sub

Err_Handler:
    End Sub

End Class
