' Fills a cascade of drop-down lists on the purchase order page. Choosing a product loads its
' versions, a version loads its platforms, and a platform loads its databases, each time from the
' Categorizations data through a late-bound BizClass.NET object. Each handler first empties every
' list below it, so a change higher up never leaves stale choices lower down. All three lookups
' share one filter shape: rows for the Requisition module or no module, limited to entries with no
' company or whose company is a group the logged-in agent belongs to. Clearing the order disables
' its related controls and drops the record-lock ID kept in session.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        ' When tracing is off, any runtime error jumps to L0 and the handler ends quietly, leaving
        ' the lists only as far as they were filled. With tracing on, errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' A lapsed session sends the user to the login page before any lookup runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim ds As DataSet
        Dim bizObject As Object
        Dim selectedProduct As String = Product.SelectedItem.Value
        ' Each dependent list is reset to a single blank entry, so no stale version, platform or
        ' database stays selectable.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Not IsNothing(Product.SelectedItem) Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            Dim row As DataRow
            Dim lastValue As String = ""
            bizObject = CreateObject("BizClass.NET")
            ' Single quotes in the product text and login ID are doubled so they fit inside SQL
            ' string literals. Results come sorted by version, which the de-duplication below
            ' depends on.
            ds = bizObject.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each row In ds.Tables(0).Rows
                If Not IsDBNull(row("Version")) Then
                    ' Because rows are sorted, equal versions are adjacent, so only the first of
                    ' each run is added. For example, 1.0, 1.0, NULL, 2.0 yields blank, 1.0, 2.0.
                    ' Null rows leave lastValue unchanged.
                    If lastValue <> row("Version").ToString() Then
                        Version.Items.Add(row("Version").ToString())
                    End If
                    lastValue = row("Version").ToString()
                End If
            Next
            ds.Dispose()
            bizObject = Nothing
        End If
        ' Focus moves to Version so the next choice in the cascade is ready.
        SetFocus(Version)
L0:
    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim ds As DataSet
        Dim bizObject As Object
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        ' Platforms need both a product and a version. Without both, the lists stay at their blank
        ' entries.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            Dim row As DataRow
            Dim lastValue As String = ""
            bizObject = CreateObject("BizClass.NET")
            ds = bizObject.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each row In ds.Tables(0).Rows
                If Not IsDBNull(row("Platform")) Then
                    If lastValue <> row("Platform").ToString() Then
                        Platform.Items.Add(row("Platform").ToString())
                    End If
                    lastValue = row("Platform").ToString()
                End If
            Next
            ds.Dispose()
            bizObject = Nothing
        End If
L0:
    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim ds As DataSet
        Dim bizObject As Object
        Database.Items.Clear()
        Database.Items.Add(" ")
        ' This is the same query shape as the version lookup with platform added. It reads the DB
        ' column into the Database list, skipping nulls and adjacent repeats.
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim row As DataRow
            Dim lastValue As String = ""
            bizObject = CreateObject("BizClass.NET")
            ds = bizObject.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each row In ds.Tables(0).Rows
                If Not IsDBNull(row("DB")) Then
                    If lastValue <> row("DB").ToString() Then
                        Database.Items.Add(row("DB").ToString())
                    End If
                    lastValue = row("DB").ToString()
                End If
            Next
            ds.Dispose()
            bizObject = Nothing
        End If
L0:
    End Sub

    Private Sub ClearPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearPO.Click
        ' Controls tied to a loaded order are disabled and the fields cleared. The session key is
        ' then removed, so the session no longer carries a locked purchase order ID.
        Schedule.Enabled = False
        Associations.Enabled = False
        PreviewPurchaseOrderButton.Enabled = False
        Me.Whiteboard.Enabled = False
        Clearfields()
        Session.Remove("RecordLockPurchaseOrderID")
    End Sub
End Class
