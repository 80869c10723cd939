Partial Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started: loads the display texts that the pages read as
        ' Application(Language & text) and Application("Item")(Language & text).
        Dim Item As New Hashtable
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        Dim RS As ADODB.Recordset = oBiz.EAGet("Translation", "Language, Caption, Translation", "1=1", 999999, "Language Asc", "", "", "")
        While RS.EOF = False
            Application(RS.Fields("Language").Value & RS.Fields("Caption").Value) = RS.Fields("Translation").Value
            Item(RS.Fields("Language").Value & RS.Fields("Caption").Value) = RS.Fields("Translation").Value
            RS.MoveNext()
        End While
        RS.Close()
        Application("Item") = Item
        Application("EAObjectsName") = "EasyAccess.biz"
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires at the beginning of each request

    End Sub

    Sub Application_EndRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Mono: when a page's On Error handler catches the thread abort of Response.Redirect or
        ' Response.End, the abort stays requested on the thread and would end a later request on it.
        If (System.Threading.Thread.CurrentThread.ThreadState And System.Threading.ThreadState.AbortRequested) <> 0 Then
            System.Threading.Thread.ResetAbort()
        End If
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires upon attempting to authenticate the user

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
        ' Mono: a page's On Error handler that catches the thread abort of Response.Redirect and raises it
        ' again (Err.Raise) would turn the redirect into an HTTP 500; the redirect is sent instead.
        If Response.IsRequestBeingRedirected Then Server.ClearError()
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session ends


        If Session("Tracing") = "False" Then
            ' Only when Tracing is "False" are errors trapped. A failure then skips every
            ' remaining cleanup step and Session.Abandon, so with Tracing on, errors propagate
            ' instead.
            On Error GoTo EndSession
        End If

        ' only want users to be active once

        If Session("InitialLoad") = "False" Then

            ' Cleanup runs only when InitialLoad is "False". Any other session is just abandoned.
            Dim crit As String
            Dim obj As Object
            Dim bizObject As Object
            Dim x1 As String

            ' clean out RecordLock
            crit = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ' Single quotes are doubled so the ID sits inside a quoted literal, e.g. O'Neil gives
            ' LockOwner = 'O''Neil'.
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject

                obj = .EADelete("RecordLock", _
                       crit, _
                       Session("LoginType"), _
                       Session("LoginID"), _
                       Session.SessionID)
            End With
            x1 = Replace(Session("LoginID"), "'", "''")
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                obj = .SaveLoginStatus(Session("LoginID"), _
                                       Session("LoginIDPassword"), _
                                       "Logged Out", _
                                       Session.SessionID, _
                                       Session("LoginType"), _
                                       False)
            End With
            bizObject = Nothing

            ' need to update the metrics
            crit = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                obj = .EADelete("SLAMetric", _
                       crit, _
                       Session("LoginType"), _
                       Session("LoginID"), _
                       Session.SessionID)
            End With
            bizObject = Nothing

            ' clean out SLAStatistic
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' This reuses the AgentID criterion built for SLAMetric, so it must stay after
                ' that assignment and before crit is rebuilt for Attribute.
                obj = .EADelete("SLAStatistic", _
                       crit, _
                       Session("LoginType"), _
                       Session("LoginID"), _
                       Session.SessionID)
            End With
            bizObject = Nothing

            ' remove all LDAP logins
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                ' This matches on the session ID, not the login, so only rows from this session
                ' are removed.
                obj = .EADelete("LDAPLogin", _
                       "SessionID = '" & Session.SessionID & "'", _
                       Session("LoginType"), _
                       Session("LoginID"), _
                       Session.SessionID)
            End With
            bizObject = Nothing

            '   other server cleanup
            crit = "EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ' Only attributes with module ID 0 are cleared for this agent.
            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                obj = .EADelete("Attribute", _
                       crit, _
                       Session("LoginType"), _
                       Session("LoginID"), _
                       Session.SessionID)
            End With
            bizObject = Nothing


        End If

        Session.Abandon()

EndSession:
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application ends
        Dim auditID As String
        Dim myArray() As Object
        Dim obj As Object
        Dim bizObject As Object
        Dim objRuntime As System.Web.HttpRuntime
        Dim sordner As String
        Dim internalname As String

        ' The runtime is read from a non-public static field. If it comes back Nothing, or the
        ' runtime has no such field (Mono), no audit entry is written.
        On Error GoTo EndApp
        objRuntime = _
            CType(GetType(System.Web.HttpRuntime).InvokeMember( _
                "_theRuntime", _
                System.Reflection.BindingFlags.NonPublic Or _
                System.Reflection.BindingFlags.Static Or _
                System.Reflection.BindingFlags.GetField, _
                Nothing, _
                Nothing, _
                Nothing), _
            System.Web.HttpRuntime)

        If objRuntime Is Nothing Then
            GoTo EndApp
        End If

        ' The runtime's shutdown message is appended to the audit Action text.
        internalname = CType(objRuntime.GetType().InvokeMember( _
            "_shutDownMessage", _
            System.Reflection.BindingFlags.NonPublic Or _
            System.Reflection.BindingFlags.Instance Or _
            System.Reflection.BindingFlags.GetField, _
            Nothing, _
            objRuntime, _
            Nothing), _
            String)

        sordner = CType(objRuntime.GetType().InvokeMember( _
            "_shutDownStack", _
            System.Reflection.BindingFlags.NonPublic Or _
            System.Reflection.BindingFlags.Instance Or _
            System.Reflection.BindingFlags.GetField, _
            Nothing, _
            objRuntime, _
            Nothing), _
            String)


        ' An audit row is written only when the shutdown reason is anything other than None.
        If InStr(System.Web.Hosting.HostingEnvironment.ShutdownReason.ToString, "None") = 0 Then
            Dim dtNow As Date = Now
            auditID = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
            ReDim myArray(255)
            myArray(0) = "ID = 2"
            myArray(1) = "AuditField = '.Biz Application End'"
            myArray(2) = "AgentID = 'System'"
            ' The reason plus message is cut to 245 characters before the surrounding quotes and
            ' the "Reason: " prefix are added.
            myArray(3) = "Action = 'Reason: " & Left(Replace(System.Web.Hosting.HostingEnvironment.ShutdownReason.ToString, "'", "''") & ". Message:" & Replace(internalname, "'", "''"), 245) & "'"
            myArray(4) = "EAModule = 'System'"
            ' Parts are not zero-padded, so March 5 at 09:07:02 yields -3-5 9:7:2.
            myArray(5) = "AuditDate = '" & CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow)) & "'"
            ' Err holds whatever error was last raised in this handler. The text is capped at 2030
            ' characters.
            myArray(6) = "BeforeValue = 'Return Code: " & Left(Err.Number & " - " & Replace(Err.Description, "'", "''"), 2030) & "'"

            bizObject = CreateObject("BizClass.NET")

            With bizObject
                obj = .EASave("Audit", _
                       "AuditID", _
                       myArray, _
                       "SYSTEM", _
                       "SYSTEM", _
                       "YOUR_AUDIT_SERVICE_KEY")
            End With

        End If
EndApp:



    End Sub

End Class
