' Saves edits to a change's worklog entry and handles the links from this page to the change's
' other pages. ModifyWorklog_Click checks the date and duration text and builds an array of
' "Column = value" strings. It passes that array to EAUpdate on a late-bound "EasyAccess.biz"
' object, then clears the form and its session keys. Each navigation handler calls SaveDirtyData
' before redirecting, so RestoreDirtyData can later refill the fields from ChangeWorklog* session
' keys, and ClearDirtyData drops those keys. Every handler with an errorhandler label traps
' runtime errors only when Session("Tracing") is "False"; otherwise the errors are raised
' normally.
Option Strict Off
Partial Public Class ChangeWorklog
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Validates the inputs, writes the entry only when its text is non-empty, and then resets the
    ''' form whether or not anything was written.
    ''' </summary>
    Private Sub ModifyWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With tracing "False", any runtime error jumps to the label at the end, so the method
        ' stops silently at the point the error happened.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim checkreturn As Object

        ' An empty date is allowed and later means the current time; only non-empty text that is
        ' not a date stops the save.
        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
            ' The message text is looked up in Application under the session language plus the
            ' English text, for example "English The Worklog Date is not the correct format.", and
            ' shown by a browser-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty duration passes here and is stored as 0 below.
        If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" Then
            If IsNumeric(WorklogDuration.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If


        ' An empty entry skips the update, but the cleanup below still runs.
        If Not WorklogEntry.Text = "" Then
            ' Only slots 0 to 4 are filled; the whole array is handed to EAUpdate.
            Dim Instruction(255) As Object
            Instruction(0) = "ChangeID = " & Session("RecordLockChangeID")
            Dim WorklogID As Object
            ' The row ID comes from the record-lock session key, not from the text box. Inside
            ' this block the local WorklogID hides the page control of the same name.
            WorklogID = Session("RecordLockChangeWorklogID")
            ' Doubling single quotes keeps the text inside the SQL string literal, so don't
            ' becomes 'don''t'.
            Instruction(1) = "Comments = '" & Replace(WorklogEntry.Text, "'", "''") & "'"
            Instruction(1) = Replace(Instruction(1), ";", ";")
            If WorklogDuration.Text = "" Then
                Instruction(2) = "HoursWorked =  0"

            Else

                ' CDbl parses with the current culture, but the value is written with the
                ' invariant culture, so the decimal separator is always "."; for example, 1.5 is
                ' written "1.5" on any server.
                Instruction(2) = "HoursWorked = " & CDbl(WorklogDuration.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
            End If
            Dim WorklogDateSavedValue As Date
            If WorklogDate.Text = "" Then
                ' With ServerTime "Enabled" the time comes from GetServerTime; otherwise it comes
                ' from the web server's clock.
                If Session("ServerTime") = "Enabled" Then
                    WorklogDateSavedValue = GetServerTime()
                Else
                    WorklogDateSavedValue = Now()
                End If
            Else
                ' Parsing uses the current culture, the same one IsDate used above.
                WorklogDateSavedValue = CType(WorklogDate.Text, Date)

            End If
            Dim newSubmitDate As String
            ' The parts are joined without zero padding, so month 3, day 5, hour 9, minute 7 and
            ' second 3 give "-3-5 9:7:3" after the year.
            newSubmitDate = CType(Year(WorklogDateSavedValue) & "-" & Month(WorklogDateSavedValue) & "-" & Day(WorklogDateSavedValue) & " " & Hour(WorklogDateSavedValue) & ":" & Minute(WorklogDateSavedValue) & ":" & Second(WorklogDateSavedValue), String)

            Instruction(3) = "WorkLogDate = '" & newSubmitDate & "'"
            ' The agent is the login ID, with quotes doubled the same way as the comments.
            Instruction(4) = "Agent = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'"
            Dim bizObject As Object
            bizObject = CreateObject("EasyAccess.biz")
            ' EAUpdate gets the row ID, the table name, a where clause built from the same ID, the
            ' instruction array, and the login type, login ID and session ID.
            checkreturn = bizObject.EAUpdate(WorklogID, "ChangeWorkLog", "WorklogID = " & WorklogID, Session("LoginID"), Instruction, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        ' The lock key is removed whether or not an update ran.
        Session.Remove("RecordLockChangeWorklogID")


        ' No entry is selected after a save, so Delete is turned off and its label is looked up
        ' again for the session language.
        DeleteWorklog.Enabled = False
        ClearWorklog.Enabled = True
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")


        ' Each highlight key is removed together with the field it fed.
        Session.Remove("HighlightedChangeWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedChangeWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedChangeWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedChangeWorklog")
        ' Outside the If block, this name refers to the page's WorklogID control again.
        WorklogID.Text = ""

        ' Removes the saved copies so RestoreDirtyData cannot put the cleared values back.
        ClearDirtyData()

        ' BindData is called only while a change ID is held in the lock key.
        If Session("RecordLockChangeID") <> "" And Not IsNothing(Session("RecordLockChangeID")) Then
            Dim changeid As Object
            changeid = Session("RecordLockChangeID")
            BindData()

        End If
errorhandler:
    End Sub

    ''' <summary>
    ''' Sets the StartNewChange flag and opens Change.aspx; unlike NewChangeRequest_Click, it leaves
    ''' the dirty-data keys in place.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
errorhandler:
    End Sub

    ''' <summary>
    ''' Logins of type LDAP-Agent or LDAP-Contact are checked under that fixed name instead of their
    ''' own ID. If an error is trapped, the function returns its default value, False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        Dim checkreturn As Boolean
        checkreturn = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = checkreturn
        bizObject = Nothing
errorhandler:

    End Function

    ''' <summary>
    ''' Copies each field into its own ChangeWorklog* session key; Remove followed by Add replaces
    ''' any earlier value.
    ''' </summary>
    Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Not IsNothing(WorklogEntry.Text) Then
            Session.Remove("ChangeWorklogEntry")
            Session.Add("ChangeWorklogEntry", WorklogEntry.Text)
        End If

        If Not IsNothing(WorklogDuration.Text) Then
            Session.Remove("ChangeWorklogDuration")
            Session.Add("ChangeWorklogDuration", WorklogDuration.Text)
        End If
        If Not IsNothing(WorklogDate.Text) Then
            Session.Remove("ChangeWorklogDate")
            Session.Add("ChangeWorklogDate", WorklogDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("ChangeWorklogSubmitter")
            Session.Add("ChangeWorklogSubmitter", Submitter.Text)
        End If

        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("ChangeWorklogCreateDate")
            Session.Add("ChangeWorklogCreateDate", CreateDate.Text)
        End If

        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("ChangeWorklogLastModifiedBy")
            Session.Add("ChangeWorklogLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("ChangeWorklogLastModifiedDate")
            Session.Add("ChangeWorklogLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(WorklogID.Text) Then
            Session.Remove("ChangeWorklogWorklogID")
            Session.Add("ChangeWorklogWorklogID", WorklogID.Text)
        End If
errorhandler:

    End Sub
    ''' <summary>
    ''' Refills only the fields whose session key exists; fields with no saved key keep their
    ''' current text.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If Not IsNothing(Session("ChangeWorklogEntry")) Then
            WorklogEntry.Text = Session("ChangeWorklogEntry")
        End If
        If Not IsNothing(Session("ChangeWorklogDuration")) Then
            WorklogDuration.Text = Session("ChangeWorklogDuration")
        End If
        If Not IsNothing(Session("ChangeWorklogDate")) Then
            WorklogDate.Text = Session("ChangeWorklogDate")
        End If
        If Not IsNothing(Session("ChangeWorklogSubmitter")) Then
            Submitter.Text = Session("ChangeWorklogSubmitter")
        End If
        If Not IsNothing(Session("ChangeWorklogCreateDate")) Then
            CreateDate.Text = Session("ChangeWorklogCreateDate")
        End If
        If Not IsNothing(Session("ChangeWorklogLastModifiedDate")) Then
            LastModifiedDate.Text = Session("ChangeWorklogLastModifiedDate")
        End If
        If Not IsNothing(Session("ChangeWorklogLastModifiedBy")) Then
            LastModifiedBy.Text = Session("ChangeWorklogLastModifiedBy")
        End If
        If Not IsNothing(Session("ChangeWorklogWorklogID")) Then
            WorklogID.Text = Session("ChangeWorklogWorklogID")
        End If

errorhandler:


    End Sub
    ''' <summary>
    ''' Removes the same keys that SaveDirtyData writes.
    ''' </summary>
    Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Session.Remove("ChangeWorklogEntry")
        Session.Remove("ChangeWorklogDuration")
        Session.Remove("ChangeWorklogDate")

        Session.Remove("ChangeWorklogSubmitter")
        Session.Remove("ChangeWorklogCreateDate")
        Session.Remove("ChangeWorklogLastModifiedDate")
        Session.Remove("ChangeWorklogLastModifiedBy")
        ' Session keys are matched without regard to case, so this removes the key written as
        ' ChangeWorklogWorklogID.
        Session.Remove("ChangeWorklogWorkLogID")
errorhandler:
    End Sub

    ''' <summary>
    ''' Like the other navigation handlers below, this saves the unsaved field text to the session
    ''' before leaving the page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
errorhandler:
    End Sub

    ''' <summary>
    ''' Same pattern as above: save the fields, then return to the main change page.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("Change.aspx")
errorhandler:
    End Sub

    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")
errorhandler:
    End Sub
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")
errorhandler:
    End Sub
    ''' <summary>
    ''' Same pattern as above, going to the finance page.
    ''' </summary>
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeFinance.aspx")
errorhandler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
errorhandler:
    End Sub
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")
errorhandler:
    End Sub
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")
errorhandler:
    End Sub
    Private Sub AuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")
errorhandler:
    End Sub

    ''' <summary>
    ''' Sets the OpenChangeRedirect flag and drops the stored search-grid page before opening
    ''' ChangeSearch.aspx.
    ''' </summary>
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyChangeRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Session.Remove("ChangeSearchDatagridPage")
        Response.Redirect("ChangeSearch.aspx")
errorhandler:
    End Sub
    ''' <summary>
    ''' Opens the same search page as MyChangeRequests_Click but sets no flag and keeps the stored
    ''' grid page.
    ''' </summary>
    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyPendingApprovals.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeSearch.aspx")
errorhandler:
    End Sub


    ''' <summary>
    ''' Starting a new change clears the saved fields instead of saving them, so they are not
    ''' carried into the new record.
    ''' </summary>
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewChangeRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ClearDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
errorhandler:
    End Sub

    ''' <summary>
    ''' Has no error trap and does not save the fields before leaving.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Follows the same save-then-redirect pattern as the other navigation handlers.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        SaveDirtyData()
        Response.Redirect("ChangeAttributes.aspx")
errorhandler:
    End Sub
End Class
