' Page handlers for the task search screen send the user to other pages and fill the cascading
' Product, Version, Platform and Database drop-downs. Each navigation handler calls SaveDirtyData
' first, then redirects; a few set session flags that the target page reads. The drop-down
' handlers form a chain: choosing a product loads versions, a version loads platforms, and a
' platform loads databases. Each level asks the late-bound EasyAccess.biz object for rows, and
' each reset of a list leaves a single blank item at the top. ClearDirtyData removes a task record
' lock through BizClass.NET and then clears task dirty data.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ADODB
Imports System.Web.UI.WebControls

Partial Public Class TaskSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The error trap is armed only when the session value Tracing is exactly "False". The
    ''' ErrorHandler label sits right before End Sub, so a trapped error just ends the handler. With
    ''' any other Tracing value, or none, errors propagate normally, and the handlers below follow
    ''' the same pattern.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The handler turns on the OpenChangeRedirect flag for ChangeSearch.aspx. Removing
    ''' ChangeSearchDatagridPage makes that page start its grid at its default page instead of the
    ''' last one viewed.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        ' Remove followed by Add leaves exactly one "True" entry, whatever value the key held
        ' before.
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")

        'Re-initialize pagination request
        Session.Remove("ChangeSearchDatagridPage")
        Response.Redirect("ChangeSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("Feedback.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("FrequentlyAsked.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        ' The destination comes from the session, so the console page can differ per login. If
        ' ConsolePage is missing, Redirect gets no usable URL and the error path above applies.
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskChange.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Unlike the trapped handlers, this one and the three after it redirect without calling
    ''' SaveDirtyData and without an error trap.
    ''' </summary>
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeScheduling.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Approvals.aspx")
    End Sub

    Private Sub Tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Task.aspx")
    End Sub

    Private Sub Costs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Costs.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskAssociations.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("Task.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Every trapped navigation handler except StartNewChange_Click calls this just before
    ''' Response.Redirect. Any saving added here therefore runs before the user leaves the page.
    ''' </summary>
    Private Sub SaveDirtyData()

    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskWorklog.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskAttachments.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("TaskAudit.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' SaveDirtyData is not called here. The StartNewChange flag is reset to a single "True" entry
    ''' before going to Change.aspx.
    ''' </summary>
    Private Sub StartNewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewChange.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' An expired or absent login sends the user to the login page before any business object
        ' is created.
        If Session("LoggedIn") Is Nothing Then
            ' user is not logged in
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objBiz As Object
        Dim Rs As New Recordset
        Dim arOptValues(4) As Object
        Dim sName As String

        ' Version, Platform and Database are all reset, even when the new product is blank, so no
        ' stale lower-level choices stay on screen.
        If Not IsNothing(Product.SelectedItem) Then
            sName = Product.SelectedItem.Text
            Version.Items.Clear()
            Version.Items.Add(" ")
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")

            ' A product of " " (the blank item) or all spaces stops after the reset, so the
            ' Version list holds only the blank entry.
            If Trim(sName) <> "" Then
                objBiz = CreateObject("EasyAccess.biz")
                ' Single quotes are doubled before the name is passed on, so a product text of
                ' ab'c is sent as ab''c.
                Rs = objBiz.getVersionList("Change", Replace(sName, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then Rs.MoveFirst()
                Do While Not Rs.EOF()
                    Version.Items.Add(Rs.Fields("Version").Value)
                    Rs.MoveNext()
                Loop
                Rs.Close()
                objBiz = Nothing
            End If
        End If
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' user is not logged in
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objBiz As Object
        Dim arOptValues(4) As Object
        Dim Rs As New Recordset
        ' The product and version slots are filled only when the selected text is not the blank
        ' item " ", so a blank choice leaves that slot empty. Slots 2 and 3 are set to a single
        ' space as placeholders.
        If Product.SelectedItem.Text <> " " Then arOptValues(0) = Replace(Product.SelectedItem.Text, "'", "''")
        If Version.SelectedItem.Text <> " " Then arOptValues(1) = Replace(Version.SelectedItem.Text, "'", "''")
        arOptValues(2) = " "
        arOptValues(3) = " "
        objBiz = CreateObject("EasyAccess.biz")
        Rs = objBiz.getPlatformList("Change", arOptValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If no platforms come back, the Platform and Database lists are reset to the blank item.
        If Rs.EOF Then
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")
            Rs.Close()
            objBiz = Nothing
            Exit Sub
        End If
        ' When rows do come back, both child lists are rebuilt from a blank entry, and only
        ' Platform is filled. Database stays blank until a platform is chosen.
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Not Rs.EOF Then Rs.MoveFirst()
        Do While Not Rs.EOF
            Platform.Items.Add(Rs.Fields("Platform").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
        objBiz = Nothing
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' user is not logged in
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objBiz As Object
        Dim arOptValues(4) As Object
        Dim Rs As New Recordset
        ' Here all three texts are used as they stand, quotes doubled, even if one is the blank
        ' item " ". Slot 3 is an empty string rather than the space used by the version handler.
        ' If no item is selected, reading SelectedItem.Text raises an error, which the trap above
        ' handles.
        arOptValues(0) = Replace(Product.SelectedItem.Text, "'", "''")
        arOptValues(1) = Replace(Version.SelectedItem.Text, "'", "''")
        arOptValues(2) = Replace(Platform.SelectedItem.Text, "'", "''")
        arOptValues(3) = ""
        objBiz = CreateObject("EasyAccess.biz")
        Rs = objBiz.getDatabaseList("Change", arOptValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If no databases come back, the Database list is reset to the blank item.
        If Rs.EOF Then
            Database.Items.Clear()
            Database.Items.Add(" ")
            Rs.Close()
            objBiz = Nothing
            Exit Sub
        End If
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Not Rs.EOF Then Rs.MoveFirst()
        Do While Not Rs.EOF
            ' Each row's DB field becomes one entry after the leading blank item.
            Database.Items.Add(Rs.Fields("DB").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
        objBiz = Nothing
        Exit Sub

ErrorHandler:
    End Sub

    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim objBiz As bizClass
        ' The lock is removed only when the session records which task was locked.
        If Not IsNothing(Session("RecordLockTaskID")) Then
            Dim objResult As Object
            Dim sWhere As String = ""
            Dim objBiz1 As Object
            Dim varID As VariantType
            varID = Session("RecordLockTaskID")
            'Take away the record lock.
            sWhere = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Task' and EAModuleID = " & varID
            objBiz1 = CreateObject("BizClass.NET")
            ' The lock delete finishes before the task dirty data is cleared below. If the delete
            ' fails while the trap is armed, the jump to ErrorHandler skips the clearing too.
            objResult = objBiz1.EADelete("RecordLock", sWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz1 = Nothing
        End If

        objBiz = New bizClass
        objBiz.ClearTaskDirtyData()
        objBiz = Nothing
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The help link redirects straight to the help console, with no save call and no error trap.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
