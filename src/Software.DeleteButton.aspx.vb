Imports System.Web.UI.WebControls

Partial Class Software
    Inherits System.Web.UI.Page

    '11/29/06 EA6 Convert Software Details

    Private Sub DeleteSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSoftware.Click
        ' When Tracing is "False", any runtime error jumps to the empty label at the end, so the
        ' click stops quietly. With any other value, errors are raised as usual.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A timed-out session is sent to login before the permission lookup, which passes the
        ' session's login ID.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '11/29/06 EA6 Convert Software Details
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            ' The message text is looked up in Application under the language prefix plus the
            ' English text. It is rendered as a client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to Delete a Software.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty DBID means no record is loaded. Otherwise deletion takes two steps: the button
        ' reads "Are you sure?" and is disabled, and Yes and No are enabled. Yes_Click then
        ' deletes the record, while No_Click undoes this state.
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Software to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            '04/26/07 EA6 Perform Tabstrip Navigation Logic
            DeleteSoftware.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteSoftware.Enabled = False
            No.Enabled = True
            Yes.Enabled = True
        End If

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Puts the Delete button back to its normal text and state and disables Yes and No, so nothing
    ''' is deleted.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '04/26/07 EA6 Perform Tabstrip Navigation Logic
        DeleteSoftware.Text = Application.Item(Session("Language") & " Delete")
        DeleteSoftware.Enabled = True
        No.Enabled = False
        Yes.Enabled = False

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Releases the record lock and deletes the software row and its linked rows. It then writes an
    ''' audit row, removes the attachment folder, signals the search page and resets the form.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Remove the record lock
        Dim sessionID As String
        Dim recordLockID
        Dim recordset As New ADODB.Recordset
        ' The lock is released only when a lock ID was stored in the session.
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            recordLockID = Session("RecordLockSoftwareID")
            Dim Biz
            Biz = CreateObject("EasyAccess.biz")
            sessionID = Biz.deleteRecordLock(recordLockID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'Clear the business object
            Biz = Nothing
        End If

        ClearDirtyData()
        '11/29/06 EA6 Convert Software Details
        Dim SoftwareID As Object
        Dim ItemDeleted As Object
        Dim AssociatedItemDeleted As Object
        Dim AssociatedCriteria As String
        ' DBID.Text is put unquoted into every delete criteria below. A non-numeric value
        ' therefore stops here, after the record lock is already released but before anything is
        ' deleted.
        Dim parsedID As Long

        'Only a numeric record id may be used in the delete criteria
        If Not Long.TryParse(DBID.Text, parsedID) Then Exit Sub

        SoftwareID = DBID.Text

        Dim Biz1
        Biz1 = CreateObject("EasyAccess.biz")
        ' The software row goes first. Each later call removes rows tied to it, either by
        ' SoftwareID or by EAModule 'Software' plus EAModuleID.
        ItemDeleted = Biz1.EADelete("Software", "SoftwareID = " & SoftwareID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz1 = Nothing

        Dim Biz2
        Biz2 = CreateObject("EasyAccess.biz")

        'If Individual License was specified, delete it
        AssociatedItemDeleted = Biz2.EADelete("IndividualLicense", "SoftwareID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz2 = Nothing

        Dim Biz6
        Biz6 = CreateObject("EasyAccess.biz")
        'Delete the Finance records
        AssociatedItemDeleted = Biz6.EADelete("Finance", "EAModule = 'Software' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz6 = Nothing

        Dim Biz9
        Biz9 = CreateObject("EasyAccess.biz")
        'Delete the Attributes
        AssociatedItemDeleted = Biz9.EADelete("Attribute", "EAModule = 'Software' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz9 = Nothing

        'Delete the Schedule item
        Dim Biz11
        Biz11 = CreateObject("EasyAccess.biz")
        AssociatedItemDeleted = Biz11.EADelete("Schedule", "EAModule = 'Software' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz11 = Nothing

        'Delete the Associations that have links to the specified Asset
        Dim Biz3
        Biz3 = CreateObject("EasyAccess.biz")
        ' Links are removed whichever side this software is on. For ID 42, rows match with
        ' EAModuleID = 42 or with AssociatedEAModuleID = 42.
        AssociatedCriteria = "(EAModule = 'Software' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Software' and AssociatedEAModuleID = " & DBID.Text & ")"
        AssociatedItemDeleted = Biz3.EADelete("Association", AssociatedCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz3 = Nothing

        'Record the deletion in the audit trail
        If Session("Auditing") = "Enabled" Then
            ' Each slot holds a "Field = value" string that EASave uses for the Audit table. Only
            ' slots 0 to 5 are filled.
            Dim WhereClause(255) As Object
            WhereClause(0) = "ID = " & DBID.Text
            WhereClause(1) = "AuditField = 'Delete Software'"
            WhereClause(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            WhereClause(3) = "Action = 'Delete'"
            WhereClause(4) = "EAModule = 'Software'"
            Dim dtNow As Date = Now()
            ' The parts are not zero-padded, so a time of 9:05:03 is written as 9:5:3.
            WhereClause(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            Dim Biz7
            Biz7 = CreateObject("EasyAccess.biz")
            AssociatedItemDeleted = Biz7.EASave("Audit", "AuditID", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            'Clear the business object
            Biz7 = Nothing
        End If

        'Remove the Attachment file in UNC associated with this Software 
        Dim pFolderPath As String

        ' Attachment rows are deleted before the files on disk are touched.
        Dim Biz10
        Biz10 = CreateObject("EasyAccess.biz")
        AssociatedItemDeleted = Biz10.EADelete("Attachments", "EAModule = 'Software' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Clear the business object
        Biz10 = Nothing

        pFolderPath = Session("AttachmentUNC")
        ' From here on, errors are skipped rather than handled. A missing folder or a failed Kill
        ' or RmDir does not stop the reset steps that follow.
        On Error Resume Next
        ' For example, an AttachmentUNC of X:\Files and ID 42 give X:\Files\Software42. Checking
        ' for a trailing backslash avoids writing it twice.
        If Right(pFolderPath, 1) = "\" Then
            pFolderPath = pFolderPath & "Software" & DBID.Text
        Else
            pFolderPath = pFolderPath & "\" & "Software" & DBID.Text
        End If
        'Kill directory contents
        Kill(pFolderPath & "\*.*")
        ' RmDir removes only an empty folder, so the files are killed first.
        RmDir(pFolderPath)

        'Cause the search to rerun if we jump over to the SoftwareSearch page...
        Application.Lock()
        ' Both values are written under Application.Lock, so a concurrent request cannot see the
        ' new timestamp paired with an old submitter session ID.
        Application.Item("SoftwareDBTimestamp") = Now()
        Application.Item("SoftwareSubmitterSessionID") = Request.Item("ASP.NET_SessionID")
        Application.UnLock()

        ' Clear the fields after the record is deleted.
        Clear_Info()
        'remove the datagrid page index
        Session.Remove("SoftwareSearchDatagridPage")
        ' Page 0 makes the search grid open on its first page.
        Session.Add("SoftwareSearchDatagridPage", 0)
        DeleteSoftware.Text = Application.Item(Session("Language") & " Delete")
        DeleteSoftware.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
        ' With the record gone, the tab buttons that act on the current record are disabled, the
        ' same as SetLoginView does when no lock is held.
        Components.Enabled = False
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        SoftwareAttachments.Enabled = False
        Associations.Enabled = False
        SaveSoftware.Text = Application.Item(Session("Language") & " Save")


ErrorHandler:

    End Sub

    ''' <summary>
    ''' Deletes the component whose ID is held in Session("ComponentToDelete"). That ID is appended
    ''' unquoted to the criteria.
    ''' </summary>
    Private Sub RemoveYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '12/04/06 EA6 Convert Software Details

        Dim result As Boolean
        Dim rs As New ADODB.Recordset

        ClearDirtyData()
        Dim Biz
        Biz = CreateObject("EasyAccess.biz")
        result = Biz.deleteSoftwareComponent("ComponentID = " & Session("ComponentToDelete"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz = Nothing
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Only drops the highlighted component ID from the session; nothing is deleted.
    ''' </summary>
    Private Sub RemoveNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("HighlightedComponentID")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Sets control states from the agent's Asset permissions, and each rule can override an
    ''' earlier one. The function never assigns a return value.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '11/29/06 EA6 Convert Software Details
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ' Lacking Read disables searching and every tab button. The record-lock block below
            ' can enable the tab buttons again.
            SearchButton.Enabled = False
            Softwares.Enabled = False
            Components.Enabled = False
            Attributes.Enabled = False
            Financing.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            SoftwareAttachments.Enabled = False
            Audit.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Attributes.Enabled = False
        End If

        ' Save is disabled without Create, but the Modify check below turns it back on.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") = False Then
            SaveSoftware.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            DeleteSoftware.Enabled = False
        End If

        ' Modify alone is enough to enable Save, even when Create is denied.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Asset") = True Then
            '04/26/07 EA6 Perform Tabstrip Navigation Logic
            SaveSoftware.Enabled = True
        End If

        '04/26/07 EA6 Perform Tabstrip Navigation Logic
        If Session("RecordLockSoftwareID") Is Nothing Then
            ' Tab buttons follow whether a software record lock is held in the session. When one
            ' is held, they are enabled even for an agent denied Read above.
            Components.Enabled = False
            Attributes.Enabled = False
            Financing.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            SoftwareAttachments.Enabled = False
            Audit.Enabled = False
        Else
            Components.Enabled = True
            Attributes.Enabled = True
            Financing.Enabled = True
            Schedule.Enabled = True
            Associations.Enabled = True
            SoftwareAttachments.Enabled = True
            Audit.Enabled = True
        End If

ErrorHandler:

    End Function
End Class
