' The error, trace and audit routines that the pages call by bare name (HandleErr, HandleError,
' WriteToErrorLog, ShowErrorMessage, WriteAudit, GetTickCount, ...) but that no file of the program
' defines; also ErrorHandler.LogCustomer, biz.ErrorClass, Biz.Utils.trace and EA.Error.
' Log routines append a line (time, page, message) to the error log file: Application("ErrorLog") when
' set, else App_Data/ErrorLog.txt under the web root. Show routines put the message where the calling
' page shows its messages: a MsgBox script in its ErrorMessage control. The *DB and audit routines
' insert a row into ErrorLog (db/02-errorlog.sql) or Audit through SqlServer.Execute.
' None of them raises an error, and none clears the Err the caller is handling.

Public Module ErrorRoutines

    Private ReadOnly LogLock As New Object

    ' The error log file: Application("ErrorLog") when set, else App_Data/ErrorLog.txt under the web root.
    Public Function ErrorLogPath() As String
        Dim path As String = ""
        If HttpContext.Current IsNot Nothing Then path = CStr(HttpContext.Current.Application("ErrorLog") & "")
        If path = "" Then path = System.IO.Path.Combine(If(HttpRuntime.AppDomainAppPath, System.IO.Path.GetTempPath()), "App_Data", "ErrorLog.txt")
        Return path
    End Function

    ' Appends "time <tab> page <tab> message" to logFile, or to ErrorLogPath() when logFile is empty.
    Public Sub WriteLogLine(ByVal message As String, Optional ByVal logFile As String = "")
        If Trim(message) = "" Then Exit Sub
        Dim saved As Exception = Err.GetException()
        Try
            If logFile = "" Then logFile = ErrorLogPath()
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(logFile)))
            SyncLock LogLock
                System.IO.File.AppendAllText(logFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & PagePath() & vbTab & OneLine(message) & vbCrLf)
            End SyncLock
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("Biz error log not written (" & ex.Message & "): " & message)
        End Try
        Restore(saved)
    End Sub

    ' Shows the message on the current page the way the pages do: a MsgBox script in the page's
    ' ErrorMessage control, else written into the response.
    Public Sub ShowMessage(ByVal message As String)
        Dim page As Page = Nothing
        If HttpContext.Current IsNot Nothing Then page = TryCast(HttpContext.Current.Handler, Page)
        If page Is Nothing OrElse Trim(message) = "" Then Exit Sub
        Dim title As String = ""
        If HttpContext.Current.Session IsNot Nothing Then title = CStr(HttpContext.Current.Session("MsgBoxTitle") & "")
        Dim script As String = "<script language=""vbscript"">MsgBox """ & Replace(OneLine(message), """", """""") & """, vbCritical, """ & Replace(title, """", """""") & """</script>"
        Dim target As ITextControl = TryCast(page.FindControl("ErrorMessage"), ITextControl)
        If target IsNot Nothing Then
            target.Text &= script
        Else
            page.Response.Write(script)
        End If
    End Sub

    ' Inserts a row into ErrorLog (ErrorDate, Page, Message, LoginID, SessionID); the file log when that fails.
    Public Sub WriteToErrorLogDB(ByVal message As String)
        Dim saved As Exception = Err.GetException()
        Try
            SqlServer.Execute("insert into ErrorLog (ErrorDate, Page, Message, LoginID, SessionID) values (@p0, @p1, @p2, @p3, @p4)", Now, PagePath(), message, SessionValue("LoginID"), SessionID())
        Catch ex As Exception
            WriteLogLine(message & " (ErrorLog table not written: " & ex.Message & ")")
        End Try
        Restore(saved)
    End Sub

    ' Inserts an Audit row; the file log when that fails.
    Public Sub InsertAudit(ByVal auditField As String, ByVal agentID As String, ByVal action As String, ByVal eaModule As String, ByVal beforeValue As String)
        Dim saved As Exception = Err.GetException()
        Try
            SqlServer.Execute("insert into Audit (AuditField, AgentID, Action, EAModule, AuditDate, BeforeValue) values (@p0, @p1, @p2, @p3, @p4, @p5)", _
                              Left(auditField, 245), agentID, Left(action, 245), eaModule, Now, Left(beforeValue, 2030))
        Catch ex As Exception
            WriteLogLine("Audit " & auditField & ": " & action & " (Audit table not written: " & ex.Message & ")")
        End Try
        Restore(saved)
    End Sub

    ' Sends the text by e-mail through the SMTP server of system.net/mailSettings; the file log when that fails.
    Public Sub SendErrorMail(ByVal recipients As String, ByVal subject As String, ByVal body As String, Optional ByVal fromAddress As String = "")
        If Trim(recipients) = "" Then Exit Sub
        Dim saved As Exception = Err.GetException()
        Try
            Dim from As New System.Net.Mail.MailAddress(If(InStr(fromAddress, "@") > 0, fromAddress, "biz@localhost"), If(InStr(fromAddress, "@") > 0, "", fromAddress))
            Using msg As New System.Net.Mail.MailMessage(from.ToString(), Replace(recipients, ";", ","), subject, body), smtp As New System.Net.Mail.SmtpClient()
                smtp.Send(msg)
            End Using
        Catch ex As Exception
            WriteLogLine("Error mail to " & recipients & " not sent: " & ex.Message)
        End Try
        Restore(saved)
    End Sub

    ' HandleErr(location, Err), HandleErr(description, location), HandleErr(number, description, location):
    ' logs the error and shows it on the page.
    Public Sub HandleErr(ByVal ParamArray details() As Object)
        Report(Describe(details))
    End Sub

    ' HandleError(exception, number, description, application, path) or HandleError(location): logs and shows.
    Public Sub HandleError(ByVal ParamArray details() As Object)
        Report(Describe(details))
    End Sub

    ' Called from a page's event handler with its sender and e: logs and shows the current Err.
    Public Sub ErrorHandlerForm(ByVal sender As Object, ByVal e As EventArgs)
        Report(If(TypeOf sender Is Control, CType(sender, Control).ID & ": ", ""))
    End Sub

    ' Logs and shows the current Err.
    Public Sub Err_Handler()
        Report("")
    End Sub

    ' Logs and shows the current Err.
    Public Sub ShowErrorMessage()
        Report("")
    End Sub

    ' Logs the error and shows it.
    Public Sub When_Error(ByVal number As Object, ByVal description As Object, ByVal location As Object)
        Report(location & ": " & number & " - " & description)
    End Sub

    ' Logs the message (with the current Err) and shows it.
    Public Sub RaiseError(ByVal message As String)
        Report(message)
    End Sub

    ' Logs the message with the current Err and shows the message.
    Public Sub DisplayError(ByVal message As String)
        WriteLogLine(WithErr(message))
        ShowMessage(message)
    End Sub

    ' showError(title, Err, kind, message): logs the error and shows the message.
    Public Sub showError(ByVal title As String, ByVal errObject As Object, ByVal kind As String, ByVal message As String)
        WriteLogLine(WithErr(Trim(title & " " & kind & " error: " & Describe(New Object() {errObject}))))
        ShowMessage(message)
    End Sub

    ' Logs "location: number - description".
    Public Sub LogError(ByVal location As Object, ByVal description As Object, Optional ByVal number As Object = "")
        WriteLogLine(location & ": " & number & " - " & description)
    End Sub

    ' Logs "location: number - description".
    Public Sub WriteToErrorLog(ByVal location As Object, ByVal description As Object, Optional ByVal number As Object = "")
        WriteLogLine(location & ": " & number & " - " & description)
    End Sub

    ' SendError(message) or SendError(application, area, description): logs it and mails it to
    ' Application("SysAdminEmailAddresses").
    Public Sub SendError(ByVal ParamArray details() As Object)
        Dim text As String = WithErr(Describe(details))
        WriteLogLine(text)
        If HttpContext.Current IsNot Nothing Then SendErrorMail(CStr(HttpContext.Current.Application("SysAdminEmailAddresses") & ""), "Biz error", text)
    End Sub

    ' Logs the error and mails it to the recipients.
    Public Sub Send_Error(ByVal number As Object, ByVal description As Object, ByVal location As Object, ByVal recipients As Object, ByVal fromAddress As Object)
        Dim text As String = location & ": " & number & " - " & description
        WriteLogLine(text)
        SendErrorMail(CStr(recipients & ""), "Biz error: " & location, text, CStr(fromAddress & ""))
    End Sub

    ' Writes the location with the time to the page trace.
    Public Sub EditTraceLocal(ByVal location As String)
        If HttpContext.Current IsNot Nothing Then HttpContext.Current.Trace.Write("EditTraceLocal", location & " at " & Now.ToString("HH:mm:ss.fff"))
    End Sub

    ' Writes the message with the time to the page trace (as a warning) and to the error log.
    Public Sub TimeTrace(ByVal message As String)
        If HttpContext.Current IsNot Nothing Then HttpContext.Current.Trace.Warn("TimeTrace", message & " at " & Now.ToString("HH:mm:ss.fff"))
        WriteLogLine(WithErr(message))
    End Sub

    ' WriteAuditEvent(procedure, beforeValue, action, afterValue, level, loginID, loginDB, description, sessionID):
    ' an Audit row for the procedure.
    Public Sub WriteAuditEvent(ByVal procedure As Object, ByVal beforeValue As Object, ByVal action As Object, ByVal afterValue As Object, ByVal level As Object, _
                               ByVal loginID As Object, ByVal loginDB As Object, ByVal description As Object, ByVal sessionID As Object)
        InsertAudit(procedure & "", loginID & "", action & If(description & "" <> "", ": " & description, ""), Split(procedure & "", ".")(0), beforeValue & "")
    End Sub

    ' WriteAudit(message, loginID, sessionID): an Audit row with the message as its Action.
    Public Sub WriteAudit(ByVal message As Object, ByVal loginID As Object, ByVal sessionID As Object)
        InsertAudit("Error", loginID & "", message & "", Split(message & "", ".")(0), "Session: " & sessionID)
    End Sub

    ' The missing Declare of kernel32's GetTickCount: milliseconds since the system started.
    Public Function GetTickCount() As Integer
        Return Environment.TickCount
    End Function

    ' Logs the text with the current Err and shows it.
    Private Sub Report(ByVal text As String)
        text = WithErr(text)
        WriteLogLine(text)
        ShowMessage(text)
    End Sub

    ' The arguments as text joined by " | ": Err gives "number - description", an exception its type.
    Private Function Describe(ByVal details() As Object) As String
        Dim parts As New System.Collections.Generic.List(Of String)
        For Each d As Object In details
            If TypeOf d Is ErrObject Then
                parts.Add(CType(d, ErrObject).Number & " - " & CType(d, ErrObject).Description)
            ElseIf TypeOf d Is Exception Then
                parts.Add(d.GetType().FullName)
            Else
                parts.Add(Convert.ToString(d))
            End If
        Next
        Return String.Join(" | ", parts.ToArray())
    End Function

    ' The text followed by the current Err when there is one the text does not already give.
    Private Function WithErr(ByVal text As String) As String
        If Err.Number = 0 OrElse (Err.Description <> "" AndAlso InStr(text, Err.Description) > 0) Then Return text
        Return Trim(text & " " & Err.Number & " - " & Err.Description)
    End Function

    ' Puts back the caller's Err when a caught failure here has cleared it.
    Private Sub Restore(ByVal saved As Exception)
        If saved IsNot Nothing AndAlso Err.Number = 0 Then Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(saved)
    End Sub

    Private Function OneLine(ByVal text As String) As String
        Return Replace(Replace(text & "", vbCr, " "), vbLf, " ")
    End Function

    Private Function PagePath() As String
        If HttpContext.Current Is Nothing OrElse HttpContext.Current.Handler Is Nothing Then Return ""
        Return HttpContext.Current.Request.Path
    End Function

    Private Function SessionValue(ByVal name As String) As String
        If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return ""
        Return CStr(HttpContext.Current.Session(name) & "")
    End Function

    Private Function SessionID() As String
        If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return ""
        Return HttpContext.Current.Session.SessionID
    End Function

End Module

' ErrorHandler.LogCustomer(logFile, description, source, number, customerUserID, customerAccountID,
' method, sessionID, url, hostAddress): one line in logFile (the error log when empty).
Public NotInheritable Class ErrorHandler
    Public Shared Sub LogCustomer(ByVal logFile As Object, ByVal description As Object, ByVal source As Object, ByVal number As Object, _
                                  ByVal customerUserID As Object, ByVal customerAccountID As Object, ByVal method As Object, _
                                  ByVal sessionID As Object, ByVal url As Object, ByVal hostAddress As Object)
        WriteLogLine(method & ": " & number & " - " & description & " (source " & source & "; customer " & customerUserID & "/" & customerAccountID & _
                     "; session " & sessionID & "; " & url & " from " & hostAddress & ")", CStr(logFile & ""))
    End Sub
End Class

' biz.ErrorClass.WriteError(page, routine, number, source, description): one line in the error log.
Public Class ErrorClass
    Public Sub WriteError(ByVal page As Object, ByVal routine As Object, ByVal number As Object, ByVal source As Object, ByVal description As Object)
        WriteLogLine(page & "." & routine & ": " & number & " - " & description & " (source " & source & ")")
    End Sub
End Class

' Biz.Utils.trace(message): the message with the current Err into the page trace and the error log.
Public NotInheritable Class Utils
    Public Shared Sub trace(ByVal message As String)
        TimeTrace(message)
    End Sub
End Class

' EA.Error: only created (Company.BindData), never called.
Namespace Global.EA
    Public Class [Error]
    End Class
End Namespace
