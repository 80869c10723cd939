' Handles the change search page's postbacks. Buttons that leave for another change page first
' save pending change data and then redirect. The Product, Version, Platform and Database
' dropdowns cascade, each filled from the EasyAccess.biz component. The attribute value list is
' filled from BizClass.NET, and the lookup and start actions hand work to Change.aspx through
' session keys. Each cascade handler reads the selections above it and resets the lists below it
' to a single blank item, so choices only make sense from the top down.
Imports System.Web.UI.WebControls

Partial Class ChangeSearch
    Inherits System.Web.UI.Page

    Private Sub Tasks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tasks.Click
        ' With Tracing set to "False", any runtime error jumps to the handler below, which shows
        ' the user a message; with any other value, errors propagate. Every handler on this page
        ' follows this pattern.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' SaveDirtyData runs before the redirect, so if it raises while errors are trapped,
        ' control jumps to ErrorHandler and the user stays on this page instead of navigating.
        SaveDirtyData()

        Response.Redirect("ChangeTasks.aspx")
        Exit Sub

ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, which also lands
        ' here while errors are trapped; the type check keeps a successful redirect from showing
        ' the save-failed message. The message is a VBScript MsgBox script block written into the
        ' ErrorMessage label, titled with Session("MsgBoxTitle").
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Same save-then-redirect order as Tasks_Click; only the target page differs, here
        ' ChangeAssociations.aspx.
        SaveDirtyData()
        Response.Redirect("ChangeAssociations.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub 'Associations_Click

    Private Sub ChangeConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Save first, then redirect to ChangeConsole.aspx; a save error keeps the user here with
        ' the message below.
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Save first, then redirect to ChangeImpactedAreas.aspx.
        SaveDirtyData()

        Response.Redirect("ChangeImpactedAreas.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub 'ImpactedAreas_Click

    Private Sub Worklogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Save first, then redirect to ChangeWorklog.aspx.
        SaveDirtyData()

        Response.Redirect("ChangeWorklog.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Finances_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Save first, then redirect to ChangeFinance.aspx.
        SaveDirtyData()
        Response.Redirect("ChangeFinance.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Save first, then redirect to ChangeAttachments.aspx.
        SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Save first, then redirect to ChangeAudit.aspx.
        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        Dim rsNewBiz As ADODB.Recordset
        Dim NewBiz As Object
        Dim ProductString As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' With no LoggedIn key, the redirect ends the request, so the lists below are not rebuilt
        ' for a timed-out session.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rsNewBiz = New ADODB.Recordset
        ' Trim turns the blank " " entry into "", which is what the check further down tests.
        ProductString = Trim(Product.SelectedItem.Text)

        'populate Version list for Search listing
        Version.Items.Clear()
        ' Every dropdown starts with a single-space item so the user can pick "nothing"; the
        ' Version and Platform handlers compare against this " " text.
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        ' Choosing the blank product leaves Version, Platform and Database each holding only the
        ' blank item, with no business call made.
        If ProductString <> "" Then
            NewBiz = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled before the text is passed on, so a product named A'B is
            ' sent as A''B. The module name "Change" and the login type, login ID and session ID
            ' go with every call on this page.
            rsNewBiz = NewBiz.getVersionList("Change", Replace(ProductString, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The cursor is moved to the first row only when rows exist; the loop then adds one
            ' Version entry per row, in recordset order.
            If Not rsNewBiz.EOF Then rsNewBiz.MoveFirst()
            While Not rsNewBiz.EOF
                Version.Items.Add(rsNewBiz.Fields("Version").Value)
                rsNewBiz.MoveNext()
            End While

            'Close the record set after all records are added
            rsNewBiz.Close()

            'Garbage collection after all updates are done.
            NewBiz = Nothing

        End If

        Exit Sub

' This label has no statements, so a trapped error simply ends the handler and leaves the lists as
' far as they were rebuilt.
ErrorHandler:

    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        Dim rsNewBiz As ADODB.Recordset
        Dim NewBiz As Object
        ' Declared with an upper bound of 4, so the array has five untyped slots; slot 4 is never
        ' set.
        Dim VersionArray(4)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        rsNewBiz = New ADODB.Recordset

        ' A blank " " product or version leaves its slot as Nothing rather than passing the space
        ' on.
        If Product.SelectedItem.Text <> " " Then VersionArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
        If Version.SelectedItem.Text <> " " Then VersionArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
        ' The platform and database slots are filled with a single space, as they are not yet
        ' chosen at this level.
        VersionArray(2) = " "
        VersionArray(3) = " "

        NewBiz = CreateObject("EasyAccess.biz")
        rsNewBiz = NewBiz.getPlatformList("Change", VersionArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' When no platforms are found, the Platform and Database lists are reset to the blank
        ' item.
        If rsNewBiz.EOF Then
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")
            'Close the record set
            rsNewBiz.Close()
            'Garbage collection after all updates are done.
            NewBiz = Nothing
            Exit Sub
        End If

        'populate Platform list for Search listing
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        ' Rows are read from the "Platform" field, one list entry each, after the blank item added
        ' just above.
        If Not rsNewBiz.EOF Then rsNewBiz.MoveFirst()
        While Not rsNewBiz.EOF
            Platform.Items.Add(rsNewBiz.Fields("Platform").Value)
            rsNewBiz.MoveNext()
        End While

        'Close the record set after all records are added
        rsNewBiz.Close()
        'Garbage collection after all updates are done.
        NewBiz = Nothing


        Exit Sub

ErrorHandler:

    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        Dim rsNewBiz As ADODB.Recordset
        Dim NewBiz As Object
        ' Five slots again; here all three selections are passed as text even when blank, and the
        ' database slot is an empty string rather than a space.
        Dim DBArray(4)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        rsNewBiz = New ADODB.Recordset

        DBArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
        DBArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
        DBArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
        DBArray(3) = ""

        NewBiz = CreateObject("EasyAccess.biz")
        ' The database list depends on all three selections above it, so it must be refreshed
        ' whenever Product, Version or Platform changes.
        rsNewBiz = NewBiz.getDatabaseList("Change", DBArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rsNewBiz.EOF Then
            Database.Items.Clear()
            Database.Items.Add(" ")
            'Close the record set
            rsNewBiz.Close()
            'Garbage collection after all updates are done.
            NewBiz = Nothing
            Exit Sub
        End If

        'populate the database list for listing
        Database.Items.Clear()
        Database.Items.Add(" ")

        If Not rsNewBiz.EOF Then rsNewBiz.MoveFirst()

        While Not rsNewBiz.EOF
            ' Entries come from the "DB" field of each row.
            Database.Items.Add(rsNewBiz.Fields("DB").Value)
            rsNewBiz.MoveNext()
        End While

        'Close the record set after all records are added
        rsNewBiz.Close()
        'Garbage collection after all updates are done.
        NewBiz = Nothing

        Exit Sub

ErrorHandler:

    End Sub

    Private Sub StartNewChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewChange.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Sets the StartNewChange flag to "True" and goes straight to Change.aspx; unlike the
        ' navigation buttons, no pending data is saved first.
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Releases this login's record lock on the change named in Session("RecordLockChangeID"), then
    ''' clears the change dirty data through bizClass. It is called before switching to a different
    ''' change.
    ''' </summary>
    Sub ClearDirtyData()
        Dim sSQL As String
        Dim bizObject As Object
        Dim myRs As Object
        Dim NewBiz As bizClass

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        'RecordLockChangeID is the ChangeID of a change that is being used.
        If Not IsNothing(Session("RecordLockChangeID")) Then

            ' Builds the filter for the lock row. For login ab'c and change 42 it gives "LockOwner
            ' = 'ab''c' and EAModule = 'Change' and EAModuleID = 42". CInt raises if the stored ID
            ' is not numeric, which sends control to ErrorHandler.
            sSQL = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Change' and EAModuleID = " & CStr(CInt(Session("RecordLockChangeID")))
            bizObject = CreateObject("BizClass.NET")
            myRs = bizObject.EADelete("RecordLock", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        'Call the clear dirty data function to clear the CGI form
        NewBiz = New bizClass
        ' Runs whether or not a lock was deleted, so dirty data is cleared even when no change was
        ' locked.
        NewBiz.ClearChangeDirtyData()
        NewBiz = Nothing

        Exit Sub

ErrorHandler:
        ' Re-raises the trapped error with its number, source and description, so the caller sees
        ' the failure and its own handler decides what happens.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ' Sets OpenChangeRedirect to "True" and ApprovalRedirect to "False". It also drops the
        ' saved grid page before reloading this page. No Tracing check is made here, so any error
        ' propagates.
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")

        Session.Remove("ApprovalRedirect")
        Session.Add("ApprovalRedirect", "False")

        Session.Remove("ChangeSearchDatagridPage")

        Response.Redirect("ChangeSearch.aspx")


    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Leaves for help without saving pending change data.
        Response.Redirect("HelpConsole.aspx")

    End Sub

    Private Sub ChangeIDLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeIDLookup.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' An empty box skips the numeric test and is stored as-is. Input such as "12a" fails
        ' IsNumeric, shows the message and stays on the page.
        If Trim(ChangeID.Text) <> "" Then
            If Not IsNumeric(ChangeID.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The ChangeID is not a Numeric. Please enter the Change ID Number. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' The current change's lock and dirty data are cleared before the new ID is stored. If
        ' ClearDirtyData re-raises, the empty handler below ends the method without redirecting.
        ClearDirtyData()
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        ' Change.aspx reads this key to open the requested change.
        Session.Add("RecordLockChangeIDTryAndGetLock", ChangeID.Text)

        Response.Redirect("Change.aspx")
        Exit Sub

ErrorHandler:

    End Sub

    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        SaveDirtyData()
        Response.Redirect("ChangeAttributes.aspx")
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The change data could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Protected Sub AttributesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AttributesList.SelectedIndexChanged
        Dim NewBiz As Object
        Dim objds As Data.DataSet
        Dim objdr As Data.DataRow
        Dim selectitem, selectvalue As Object

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Both sides of the And are evaluated. Selecting an entry whose value is blank after
        ' trimming leaves ValuesList untouched.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            selectvalue = AttributesList.SelectedItem.Value
            selectitem = AttributesList.SelectedItem.Text
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")
            NewBiz = CreateObject("BizClass.NET")
            ' UNION merges the predefined values for the attribute with values already recorded on
            ' changes and removes duplicates across both. The result is sorted ascending, and
            ' quotes in the attribute name are doubled as elsewhere.
            objds = NewBiz.EASelect("Select Distinct AttributeValue" & _
                                    " FROM PreDefinedAttribute" & _
                                    " WHERE EAModule = 'Change'" & _
                                    " and AttributeName = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "'" & _
                                    " union " & _
                                    "select Distinct AttributeValue" & _
                                    " from Attribute" & _
                                    " WHERE EAModule = 'Change' " & _
                                    " and Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "'" & _
                                    " ORDER BY AttributeValue ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objdr In objds.Tables(0).Rows
                ' Each value serves as both the display text and the item value, after the leading
                ' blank item.
                ValuesList.Items.Add(New ListItem(objdr("AttributeValue").ToString, objdr("AttributeValue").ToString))
            Next
            objds.Dispose()
            NewBiz = Nothing
        End If

        Exit Sub

ErrorHandler:


    End Sub
End Class
