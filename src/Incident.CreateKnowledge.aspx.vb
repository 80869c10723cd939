' Turns the current incident into a proposed knowledgebase entry, or opens that entry once it
' exists. One button does both jobs. After a successful save, its caption changes and the new KBID
' is kept in session, so the next click takes the navigation branch instead. Creating an entry
' checks permission and input, builds "column = value" strings, and saves them through a
' late-bound business object. It then writes the new KBID back onto the incident when an incident
' number was entered.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Incident
    Inherits Page

    ''' <summary>
    ''' Messages are looked up in Application under a key prefixed by the session language. They are
    ''' sent to the browser as a VBScript MsgBox written into the ErrorMessage label.
    ''' </summary>
    Private Sub CreateKB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateKB.Click
        'Never Allow Debugging on a Production Site
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim bizObject As Object
        Dim EventTime As Date
        Dim NowFormatted As String
        Dim arrValues(255) As Object

        'If the session times out and the user clicks a link, then redirect them to the Login Page
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Select Case CreateKB.Text
            Case Is <> Application(Session("Language") & " Create Knowledge")
                SaveDirtyData()
                Dim objBizClass As New BizClass
                objBizClass.ClearKnowledgebaseDirtyData()
                objBizClass = Nothing
                Session.Remove("RecordLockKBID")
                Session.Add("RecordLockKBID", Session("IncidentKBID"))
                Response.Redirect("Knowledgebase.aspx")
        End Select

        'Check permissions on the Create button
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Knowledgebase Entry.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Validate
        If Summary.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Summary.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        ' A blank incident number is allowed. It only skips the incident update further down.
        If Not IsNumeric(IncidentID.Text) And Not Trim(IncidentID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The KB IncidentID must be Numeric.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '' Timestamp Events - start -
        EventTime = CDate(Now())
        ' Parts are not zero-padded, so 9 hours, 5 minutes and 7 seconds become "9:5:7".
        NowFormatted = CStr(Year(EventTime)) & "-" & CStr(Month(EventTime)) & "-" & CStr(Day(EventTime)) & " " & CStr(Hour(EventTime)) & ":" & CStr(Minute(EventTime)) & ":" & CStr(Second(EventTime))
        '' Timestamp Events - end -

        arrValues(0) = "KBStatus = 'Proposed'"
        arrValues(1) = "KBDate = '" & Replace(NowFormatted, " '", "''") & "'"
        arrValues(2) = "KBOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        arrValues(3) = "KBSummary = '" & Replace(Summary.Text, "'", "''") & "'"
        arrValues(4) = "KBDescription = 'Knowledgebase created from Incident " & IncidentID.Text & "'"
        arrValues(5) = "KBProduct = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
        arrValues(6) = "KBVersion = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
        arrValues(7) = "KBPlatform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
        arrValues(8) = "KBDB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
        arrValues(9) = "KBIncidentID = '" & IncidentID.Text & "'"

        'Create a Record in the KnowledgeBase Table and get back the KBID of the newly created record.
        bizObject = CreateObject("BizClass.NET")
        ' The returned value is the KBID of the new row. It is used both for the incident update
        ' and for the button caption.
        Dim strCreateKB As Object = bizObject.EASave("KnowledgeBase", "KBID", arrValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Add the KBID of the new KB to the Incident record.
        If Trim(IncidentID.Text) <> "" Then
        bizObject = CreateObject("BizClass.NET")
        ' The number formats use the invariant culture, so the SQL gets plain digits whatever the
        ' server culture is.
        Dim strUpdateIncident As Object = bizObject.EASQL("Update Incident Set KBID = " & CLng(strCreateKB).ToString(System.Globalization.CultureInfo.InvariantCulture) & " Where IncidentID = " & CLng(IncidentID.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        End If
        CreateKB.Text = "KB " & strCreateKB & " " & Application(Session("Language") & " Created!")
        Session.Remove("IncidentKBID")
        ' Storing the KBID here is what lets the next click lock and open this entry through the
        ' first branch.
        Session.Add("IncidentKBID", strCreateKB)

        Exit Sub

Err_Handler:
        ' A redirect ends the request by aborting the thread, so that exception is not shown to
        ' the user.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' Quotes in the error text are doubled so that the message stays inside the VBScript
            ' string literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Err.Description, """", """""") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
