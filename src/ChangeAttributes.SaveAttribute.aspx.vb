Imports System.Web.UI


Partial Public Class ChangeAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the attribute form for the current change. It creates a row when DBID is blank and
    ''' otherwise updates the row that DBID names, writing an audit row when auditing is enabled.
    ''' Errors jump to the handler only when Tracing is exactly "False".
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim LoginID As String
        Dim EAValues(255) As Object
        Dim Result As DataSet
        Dim Success As Boolean
        Dim ChangesID As Long
        Dim bizObject As Object
        Dim TheID As Long
        Dim Criteria As String
        Dim Tnow As String
        Dim TheChangeType As Object

        ' Nothing is saved unless a name is typed or a predefined entry other than the blank first
        ' item is chosen. When both are blank, a localized message is shown and the save stops.
        If Trim(AttributesList.SelectedItem.Text) = "" And Trim(Attribute.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & _
            " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & _
            """, vbInformation, """ & Session("MsgBoxTitle") & _
            """" & "</script>"
            Exit Sub
        End If

        ' Pending edits are saved before this attribute, so they persist even if the checks below
        ' stop the save.
        SaveDirtyData()

        ' A nonzero length converts to True, so a name made only of spaces is saved as an empty
        ' string.
        If Trim(Attribute.Text).Length Then
            EAValues(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            EAValues(0) = "Attribute = ''"
        End If

        If Trim(AttributeValueTextBox.Text).Length Then
            EAValues(1) = "AttributeValue = '" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "'"
        Else
            EAValues(1) = "AttributeValue = ''"
        End If

        EAValues(2) = "EAModule = 'Change'"
        EAValues(3) = "EAModuleID = " & Session("RecordLockChangeID")
        EAValues(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        ' An empty DBID marks a new attribute. The creation path checks for a duplicate, fills the
        ' created and submitter slots, and stores the new ID back into DBID.
        If DBID.Text = "" Then
            'look for the name in the database before creating one...
            bizObject = CreateObject("BizClass.NET")
            ' The duplicate check matches the exact trimmed name within the current change. Typing
            ' "Rack" when the change already has "Rack" shows the message below and saves nothing.
            Result = bizObject.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' and EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Result.Tables(0).Rows.Count > 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & _
                    " This Attribute already exists.") & _
                    """, vbInformation, """ & Session("MsgBoxTitle") & _
                    """" & "</script>"
                Exit Sub
            End If
            Result.Dispose()
            bizObject = Nothing

            If DBID.Text = "" Then
                'Build created info
                If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                    Tnow = ""
                    Dim dtNow As Date = Date.Now
                    ' Parts are not zero-padded, so a time of 14:05:07 is written as "14:5:7".
                    Tnow = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                    EAValues(5) = "CreateDate = '" & Trim(Tnow) & "'"
                Else
                    EAValues(5) = "CreateDate = NULL"
                End If
            End If

            If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                Tnow = ""
                Dim dtNow As Date = Date.Now
                Tnow = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                EAValues(6) = "LastModifiedDate = '" & Trim(Tnow) & "'"
            Else
                EAValues(6) = "LastModifiedDate = NULL"
            End If

            If DBID.Text = "" Then
                ' Submitter (slot 7) and LastModifiedBy (slot 8) are set only for a non-blank
                ' login, so a blank login leaves both unfilled.
                If Trim(Session("LoginID")).Length Then
                    TheChangeType = Trim(Session("LoginID"))
                    EAValues(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
            End If

            If Trim(Session("LoginID")).Length Then
                EAValues(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            bizObject = CreateObject("BizClass.NET")
            ' EASave returns the new AttributeID. It is written into DBID so that the notification
            ' check below and any later save on this page refer to the new row.
            ChangesID = bizObject.EASave("Attribute", "AttributeID", EAValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

            DBID.Text = ChangesID

            LoginID = Session("LoginID")
            bizObject = CreateObject("BizClass.NET")
            ' Notification rules are checked against the new row's ID, with the login passed as
            ' stored in the session rather than quote-escaped.
            Success = bizObject.CheckNotificationCriteria(DBID.Text, LoginID, "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

            ' The audit row is written only when Auditing is exactly "Enabled". BeforeValue comes
            ' from the session, and AfterValue comes from the untrimmed text box.
            If Session("Auditing") = "Enabled" Then
                Dim EAValues1(255) As Object
                EAValues1(0) = "ID = " & Session("RecordLockChangeID")
                EAValues1(1) = "AuditField = '" & Replace(Attribute.Text, "'", "''") & "'"
                EAValues1(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                EAValues1(3) = "Action = 'Create'"
                EAValues1(4) = "EAModule = 'Change'"
                Dim dtNow As Date = Now
                EAValues1(5) = "AuditDate = '" & CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow)) & "'"
                EAValues1(6) = "BeforeValue = '" & Replace(Session("ChangeAttributeBeforeValue"), "'", "''") & "'"
                EAValues1(7) = "AfterValue = '" & Replace(AttributeValueTextBox.Text, "'", "''") & "'"
                bizObject = CreateObject("BizClass.NET")
                Success = bizObject.EASave("Audit", "AuditID", EAValues1, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
            End If
        Else
            'Build update Criteria
            Criteria = "AttributeID = " & CLng(DBID.Text)
            ' On the update path the criteria targets one row by DBID, so DBID "42" gives
            ' "AttributeID = 42". CLng raises an error when DBID is not numeric, which sends
            ' control to the handler when tracing is off.
            LoginID = Session("LoginID")
            TheID = DBID.Text
            ' One timestamp feeds both LastModifiedDate and the audit date, so the two match.
            ' Slots 5 and 7 stay unfilled here, so no creation date or submitter is sent with the
            ' update.
            Dim dtNow As Date = Now
            EAValues(6) = "LastModifiedDate = '" & CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow)) & "'"
            ' Unlike the create path, LastModifiedBy is sent even for a blank login.
            EAValues(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            bizObject = CreateObject("BizClass.NET")
            ChangesID = bizObject.EAUpdate(TheID, "Attribute", Criteria, LoginID, EAValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If Session("Auditing") = "Enabled" Then
                Dim EAValuesA(255) As Object
                EAValuesA(0) = "ID = " & Session("RecordLockChangeID")
                EAValuesA(1) = "AuditField = '" & Replace(Attribute.Text, "'", "''") & "'"
                EAValuesA(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                EAValuesA(3) = "Action = 'Modify'"
                EAValuesA(4) = "EAModule = 'Change'"
                EAValuesA(5) = "AuditDate = '" & CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow)) & "'"
                EAValuesA(6) = "BeforeValue = '" & Replace(Session("ChangeAttributeBeforeValue"), "'", "''") & "'"
                EAValuesA(7) = "AfterValue = '" & Replace(AttributeValueTextBox.Text, "'", "''") & "'"
                bizObject = CreateObject("BizClass.NET")
                Success = bizObject.EASave("Audit", "AuditID", EAValuesA, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
            End If
        End If

        ' Form state is cleared before the redirect reloads this page. Response.Redirect ends the
        ' request by raising ThreadAbortException, and the handler below skips its message for
        ' that exception.
        ClearDirtyData()
        Clear_Info()
        Response.Redirect("ChangeAttributes.aspx")

ErrorHandler:
        ' Normal completion also falls through to this label, so the Err.Number check keeps the
        ' message from showing when nothing failed.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Attribute could not be saved."", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub
    ''' <summary>
    ''' Saves pending edits, then opens the tasks page. A save failure shows a message only when
    ''' tracing is off, because otherwise the error propagates.
    ''' </summary>
    Protected Sub TasksButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")
ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The changes could not be saved."", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub
    ''' <summary>
    ''' Saves pending edits and reloads this page. With tracing off, errors land on an empty handler
    ''' and no message is shown.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeAttributes.aspx")
ErrorHandler:
    End Sub
End Class
