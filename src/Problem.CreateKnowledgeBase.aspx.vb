Imports EA.Ben
Imports EA.FourthShift

Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles both states of the CreateKB button. While its caption is the translated "Create
    ''' Knowledge", it validates the form and inserts a new knowledgebase entry for this problem.
    ''' After a successful insert the caption no longer matches, so the next click saves pending
    ''' data and opens the Knowledgebase page for the stored entry.
    ''' </summary>
    Private Sub CreateKB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateKB.Click
        ' Errors are trapped only when Tracing is exactly "False". Any other value lets the error
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo errorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim varRetVal As Object
        Dim dtmCurrentDate As Date
        Dim strNow As String
        Dim strNewKBID As Object
        Dim bizObject As Object
        Dim objData2() As Object
        Dim objBiz As bizClass

        ' The caption is the translated one (Translate sets it), so it is compared in the session language.
        If CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge") Then

            ' Create rights on "Incident" are required. The login ID has its quotes doubled before
            ' the lookup.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & """" & Application.Item(Session("Language") & " You do not have permission to create a Knowledgebase Entry.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            ElseIf Summary.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & """" & Application.Item(Session("Language") & " Please enter the Summary.") & " " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(Summary)
            ElseIf IsNumeric(Me.ProblemID.Text) = False And Trim(Me.ProblemID.Text) <> "" Then
                ' A blank ProblemID passes this check and is stored as 0 below. Only non-blank,
                ' non-numeric text is rejected.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & """" & Application.Item(Session("Language") & " The KB IncidentID must be Numeric.") & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Else

                ' ReDim gives slots 0 to 14. Slots 6 and 14 are never assigned here, so they stay
                ' Nothing when the array is passed on.
                ReDim objData2(14)
                dtmCurrentDate = Now()
                ' The timestamp is built without zero padding, so a time of 09:07:03 becomes
                ' "9:7:3" after the date part.
                strNow = CStr(Year(dtmCurrentDate)) & "-" & CStr(Month(dtmCurrentDate)) & "-" & CStr(Microsoft.VisualBasic.DateAndTime.Day(dtmCurrentDate)) & " " & CStr(Hour(dtmCurrentDate)) & ":" & CStr(Minute(dtmCurrentDate)) & ":" & CStr(Second(dtmCurrentDate))
                ' The array is positional. It holds 0, then the status "Proposed", the timestamp,
                ' the problem ID or 0, the login, and the summary. Slot 7 is a note, slots 8 to 11
                ' are the four categorization values, and slot 13 is "Insert".
                objData2(0) = 0
                objData2(1) = "Proposed"
                objData2(2) = Replace(strNow, "'", "''")
                If ProblemID.Text = "" Then
                    objData2(3) = 0
                Else
                    objData2(3) = Replace(ProblemID.Text, "'", "''")
                End If
                objData2(4) = Replace(Session("LoginID"), "'", "''")
                objData2(5) = Replace(Summary.Text, "'", "''")
                ' This uses the raw ProblemID text, so with a blank ID the note ends after
                ' "Problem ".
                objData2(7) = "Knowledgebase created from Problem " & ProblemID.Text
                objData2(8) = Replace(Product.SelectedItem.Value, "'", "''")
                objData2(9) = Replace(Version.SelectedItem.Value, "'", "''")
                objData2(10) = Replace(Platform.SelectedItem.Value, "'", "''")
                objData2(11) = Replace(Database.SelectedItem.Value, "'", "''")
                objData2(12) = ""
                objData2(13) = "Insert"

                bizObject = CreateObject("EasyAccess.biz")
                ' The returned ID is reused in the Problem update, the button caption and the
                ' session item below.
                strNewKBID = bizObject.saveKBEntry(objData2, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                ' The Problem row is linked only when an ID was entered. Both IDs are spliced
                ' unquoted, so they are written as numeric literals.
                If Trim(ProblemID.Text) <> "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    varRetVal = bizObject.EASQL("Update Problem Set KBID = " & strNewKBID & " Where ProblemID = " & ProblemID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    bizObject = Nothing
                End If

                ' Changing the caption is what switches the next click into the navigation branch.
                CreateKB.Text = "KB " & strNewKBID & " Created!"
                Session.Remove("ProblemKBID")
                ' Remove followed by Add replaces the value. The navigation branch later copies
                ' ProblemKBID into RecordLockKBID.
                Session.Add("ProblemKBID", strNewKBID)

            End If

        Else
            '-- Any Dirty Data for other tables should be saved before we Are LEAVING to the next page --
            '-- Dirty Data in other tables may or may not have editing fields on the page we are navigating to --
            SaveDirtyData()

            '-- Clear the Knowledgebase table of Dirty Data --
            objBiz = New bizClass
            ' Pending knowledgebase edits are cleared after the other tables are saved and before
            ' leaving the page.
            objBiz.ClearKnowledgebaseDirtyData()
            objBiz = Nothing
            '-- Remove any Record Locks for this user/session
            Session.Remove("RecordLockKBID")
            ' Knowledgebase.aspx receives the entry to open through RecordLockKBID.
            Session.Add("RecordLockKBID", Session("ProblemKBID"))
            Response.Redirect("Knowledgebase.aspx")
        End If

        Exit Sub
errorHandler:
        ' The ThreadAbortException thrown by Response.Redirect is ignored, so a redirect does not
        ' show the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & """" & "The Knowledgebase Entry could not be created." & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

End Class
