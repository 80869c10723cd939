Imports System.Web.UI.WebControls
Partial Class Site
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Resets the page to a blank new-site form. It clears dirty data, empties the text fields and
    ''' reloads the State, Status and SLA dropdowns from EasyAccess.biz. It then drops the site's
    ''' session keys, disables the actions tied to a site, hides the attribute and attachment
    ''' panels, leaves an empty disabled journal panel and redirects to Site.aspx. With trapping on,
    ''' an error jumps to the empty Err_Handler and the method ends with the form partly reset.
    ''' </summary>
    Public Sub ClearSite()

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ClearDirtyData()

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim myConnection As Object
        Dim RS As New ADODB.Recordset
        Dim Counter As Integer

            Label1.Text = Application.Item(Session("Language") & " Site Information")
            Name.Text = ""
            Address.Text = ""
            Phone.Text = ""
            Fax.Text = ""
            City.Text = ""
            Comment.Text = ""
            Zip.Text = ""
            Country.Text = ""
            DBID.Text = ""
            StartDate.Text = ""
            EndDate.Text = ""
            RenewalDate.Text = ""
            ExpiryDate.Text = ""

            CompanyDropDown.Items.Clear()
            CompanyDropDown.Items.Add(" ")

            If Session("LoginType") = "Agent" Then

                If CompanyDropDown.Items.Count < 1 Then

                    Counter = 1
                    CompanyDropDown.Items.Add(" ")

                    myConnection = CreateObject("EasyAccess.biz")
                    RS = myConnection.EAget("Company","*","1=1",99999,"CompanyID",Session("LoginType"),Session("LoginID"),Session.SessionID)
                    If Not (RS.EOF) Then
                        RS.MoveFirst()
                    End If

                    Do While Not RS.EOF
                        CompanyDropDown.Items.Add(RS.Fields("CompanyName").Value)
                        CompanyDropDown.Items(Counter).Text = RS.Fields("CompanyName").Value
                        CompanyDropDown.Items(Counter).Value = RS.Fields("CompanyName").Value
                        RS.MoveNext()
                        Counter = Counter + 1
                    Loop
                    RS.Close()
                    myConnection = Nothing

                End If

            Else
                CompanyDropDown.Items.Add(" ")
            End If


            ' Each lookup list gets a blank first entry, then one entry per returned row. New
            ' ListItem(text) leaves Value unset, so each state's Value reads back as its text.
            State.Items.Clear()
            State.Items.Add(" ")
            myConnection = CreateObject("EasyAccess.biz")
            RS = myConnection.getStates(Session("LoginType"),Session("LoginID"),Session.SessionID)
            ' MoveFirst is called only on a non-empty recordset. An empty result leaves the list
            ' holding just the blank entry.
            If Not (RS.EOF) Then
                RS.MoveFirst()
            End If

            Do While Not RS.EOF
                State.Items.Add(New ListItem(RS.Fields("State").Value))
                RS.MoveNext()
            Loop
            RS.Close()
            myConnection = Nothing

            Status.Items.Clear()
            Status.Items.Add(" ")
            myConnection = CreateObject("EasyAccess.biz")
            RS = myConnection.getCompanyStatusList(Session("LoginType"),Session("LoginID"),Session.SessionID)
            If Not (RS.EOF) Then
                RS.MoveFirst()
            End If

            Do While Not RS.EOF
                Status.Items.Add(RS.Fields("CompanyStatus").Value)
                RS.MoveNext()
            Loop
            RS.Close()
            myConnection = Nothing


            SLA.Items.Clear()
            SLA.Items.Add(" ")
            myConnection = CreateObject("EasyAccess.biz")
            ' SLA names are fetched for the "Site" module only.
            RS = myConnection.getSLAShortList("Site",Session("LoginType"),Session("LoginID"),Session.SessionID)
            If Not (RS.EOF) Then
                RS.MoveFirst()
            End If

            Do While Not RS.EOF
                SLA.Items.Add(RS.Fields("SLAName").Value)
                RS.MoveNext()
            Loop
            RS.Close()
            myConnection = Nothing

            ' Removing RecordLockSiteID means no site is open. AddAttachment_Click checks that key
            ' and refuses uploads until a site is saved or selected again.
            Session.Remove("SitePageIndex")
            Session.Remove("HighlightedSiteID")
            Session.Remove("RecordLockSiteID")
            Session.Remove("SiteDatagridType")
            Session.Remove("SiteSearchCriteria")

            SaveOffice.Text = Application.Item(Session("Language") & " Save")
            DeleteOffice.Text = Application.Item(Session("Language") & " Delete")

            ' Delete, its Yes/No confirmation, and the attachment, attribute, journal and
            ' related-record actions are disabled while no site is loaded.
            DeleteOffice.Enabled = False
            Yes.Enabled = False
            No.Enabled = False
            Session.Remove("RecordLockSiteAttributeID")
            ShowAttachment.Enabled = False
            SaveToDisk.Enabled = False
            DeleteAttachment.Enabled = False
            AddAttachment.Enabled = False
            SaveAttribute.Enabled = False
            SaveJournal.Enabled = False
            ShowOpenIncidents.Enabled = False
            ShowChangeRequests.Enabled = False
            ShowProjects.Enabled = False
            ShowAudit.Enabled = False


        ' The related-data buttons stay disabled too, so no grid view can be opened before a site
        ' is chosen.
        ShowJournalEntries.Enabled = False
        ShowAssociations.Enabled = False
        ShowAttributes.Enabled = False
        ShowAssets.Enabled = False
        ShowAttachments.Enabled = False

        SaveJournal.Enabled = False
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")

        ' The journal panel is left visible but empty and disabled, with its delete and panel
        ' buttons disabled, as the default panel for a blank form.
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False

        JournalEntry.Enabled = False
        JournalEntry.Text = ""

        ' Attribute and attachment controls are hidden and their switch buttons disabled, the
        ' reverse of the panel switches in SaveAttribute_Click and AddAttachment_Click.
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
        AttributesButton.Enabled = False

        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False
        Attachments.Enabled = False

        'Clear Record Locks
        Session.Remove("RecordLockSiteJournalEntryID")
        Session.Remove("RecordLockSiteAttributeID")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")

        ' Redirect reloads Site.aspx with the cleared session state and ends the request.
        Response.Redirect("Site.aspx")

Err_Handler:


    End Sub

    ''' <summary>
    ''' Uploads a file and attaches it to the open site. It needs a login and a RecordLockSiteID and
    ''' cuts the posted name down to its bare file name. It rejects names that IsBlockedAttachment
    ''' flags or that already exist in the site folder. Otherwise it saves the file, records it in
    ''' Attachments through EASave and switches the page to the attachment view. If recording fails
    ''' after the file is written, Err_Handler deletes the file again.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim EAResult As Object
        Dim Counter As Integer
        Dim FileName As String
        Dim AttachmentFile As String
        Dim ServerPath As String
        Dim AttachmentEntry As Object
        Dim RS As ADODB.Recordset
        Dim TimeStamp As String
        Dim FileSaved As Boolean

        If Session("RecordLockSiteID") Is Nothing Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "You must be updating a Site to save an Attachment. Please save this Site first, or select an existing Site. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' An empty posted file name means nothing was chosen, which falls through to the Else
        ' message.
        If Not (FileInput.PostedFile.FileName() = "") Then

            RS = New ADODB.Recordset
            FileName = FileInput.PostedFile.FileName()

            ' Forward slashes become backslashes so the loop below strips either style of path.
            ' "C:/docs/plan.pdf" becomes "C:\docs\plan.pdf" and then "plan.pdf", while a bare
            ' "plan.pdf" passes through unchanged.
            AttachmentFile = Replace(FileName, "/", "\")
            Counter = 1

            Do Until Counter = 0
                Counter = InStr(AttachmentFile, "\")
                AttachmentFile = Mid(AttachmentFile, Counter + 1)
            Loop

            If IsBlockedAttachment(AttachmentFile) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ServerPath = Server.MapPath(".")

            ' FileName now holds the full server path. This same string goes into the FileName
            ' column, and DeleteYes_Click rebuilds it to find the row.
            FileName = Session("AttachmentUNC") & "\Site" & Session("RecordLockSiteID") & "\" & AttachmentFile

            ' An existing file with the same name is refused rather than overwritten.
            If System.IO.File.Exists(FileName) = True Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "A file by this name is already attached to the Site. Delete the original before adding this new file of the same name. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            Else

                ' Each site gets its own folder, created on the first upload.
                If System.IO.Directory.Exists(Session("AttachmentUNC") & "\Site" & Session("RecordLockSiteID")) = False Then
                    System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Site" & Session("RecordLockSiteID"))
                End If

                FileInput.PostedFile.SaveAs(FileName)
                ' FileSaved is True only between a successful SaveAs and the return of EASave. If
                ' EASave raises an error, Err_Handler sees True and deletes the file just written.
                ' An error before SaveAs or after EASave leaves any stored file in place.
                FileSaved = True

                ' Only slots 0 to 5 of s are filled, each as a "Column = value" string.
                Dim s(2555) as Object

                Dim dtNow As Date = Date.Now
                TimeStamp = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                s(0) = "EAModule = 'Site'"
                s(1) = "EAModuleID = " & Session("RecordLockSiteID")
                s(2) = "FileName = '" & Replace(FileName, "'", "''") & "'"
                s(3) = "FileDate = '" & TimeStamp & "'"
                ' ContentLength is the upload's size in bytes.
                s(4) = "FileSize = " & FileInput.PostedFile.ContentLength
                s(5) = "Comments = '" & Replace(AttachmentComments.Text, "'", "''") & "'"

                AttachmentEntry = CreateObject("EasyAccess.biz")
                EAResult = AttachmentEntry.EASave("Attachments", "AttachmentID", s, Session("LoginType"), Session("LoginID"), Session.SessionID)
                FileSaved = False
                AttachmentEntry = Nothing

                AttachmentComments.Text = ""

                ' Panel switch to the attachment view: journal and attribute controls are hidden
                ' with their buttons enabled, and the attachment controls are shown with the
                ' Attachments button disabled as the current view.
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

                ' The grid is rebound in the Attachments view with no highlight or stored page
                ' index.
                Session.Remove("SiteDatagridType")
                Session.Add("SiteDatagridType", "Attachments")

                Session.Remove("RecordLockSiteAttachmentID")

                Session.Remove("HighlightedSiteDatagridID")
                Session.Remove("SitePageIndex")

                BindData(Session("SiteDatagridType"))

            End If

        Else

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "Please select a file to Attach by clicking the Browse button. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' Exit Sub keeps a successful upload from falling into Err_Handler, which has no error
        ' check and would always show the failure message.
        Exit Sub

Err_Handler:
        ' Reached only through a trapped error, which happens only when Tracing is "False".
        If FileSaved Then
            System.IO.File.Delete(FileName)
        End If
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Attachment could not be saved.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

    End Sub
    ''' <summary>
    ''' Cancels the two-step attachment delete started by DeleteAttachment_Click, restoring the same
    ''' button state that DeleteYes_Click sets after a delete.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

Err_Handler:

    End Sub
End Class
