Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BizClass
Imports System.Web
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Net.Mail

Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

    '*******************************************************************************************
    'Start of Dropdown eventhandlers (changes in value cascades the contents of other fields)
    '*******************************************************************************************
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        ' When the session's Tracing value is "False", any runtime error below jumps to the empty
        ' ErrorHandler label and the handler ends quietly. With any other value, errors are raised
        ' normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn session entry is treated as an expired session. Response.Redirect
        ' with one argument also ends the current response.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim currentProduct As String
        Dim MyDataSet As System.Data.DataSet
        Dim BizUser As Object
        Dim Item(4) As Object

        currentProduct = Product.SelectedItem.Value
        ' Clearing Version, Platform and Database and seeding each with a single-space item resets
        ' everything below the product. The save handler treats a selected Value of " " as an
        ' empty tier.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False Then
            Version.Items.Clear()
            Version.Items.Add(" ")

            Dim myRow As System.Data.DataRow
            Dim lastData As String
            lastData = ""

            BizUser = CreateObject("BizClass.NET")
            ' Reads the Version column of Categorizations, sorted ascending. Because AND binds
            ' tighter than OR, the inner filter matches rows for this product that either have no
            ' company, or whose company is the name of a group the logged-in user belongs to
            ' through GroupMembers. Either way the module must also be Requisition, empty or null.
            ' Single quotes are doubled so the text fits inside the SQL literals.
            MyDataSet = BizUser.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The ascending sort makes equal versions adjacent, so comparing with the previous
            ' value adds each distinct version once. Rows 1.0, 1.0, 2.0 give the items " ", "1.0",
            ' "2.0". Null rows are skipped and leave lastData unchanged.
            For Each myRow In MyDataSet.Tables(0).Rows

                If IsDBNull(myRow("Version")) = False Then

                    If lastData <> myRow("Version").ToString Then
                        Version.Items.Add(myRow("Version").ToString)
                    End If

                    lastData = myRow("Version").ToString

                End If

            Next
            ' The data set is disposed and the business object reference is released once the list
            ' has been filled.
            MyDataSet.Dispose()
            BizUser = Nothing
        End If
        ' Moves the cursor to the Version list so the user can continue down the cascade.
        SetFocus(Version)
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim MyDataSet As System.Data.DataSet
        Dim BizUser As Object
        Dim Item(4) As Object

        ' Only the levels below Version are reset here, so the product and version the user chose
        ' stay selected.
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False Then
            Dim myRow As System.Data.DataRow
            Dim lastData As String
            lastData = ""

            BizUser = CreateObject("BizClass.NET")
            ' Same filter as the product handler with an added Version match. It returns the
            ' Platform column in ascending order for de-duplication.
            MyDataSet = BizUser.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each myRow In MyDataSet.Tables(0).Rows

                ' Null platforms are skipped, and adjacent duplicates are suppressed by the
                ' lastData comparison.
                If IsDBNull(myRow("Platform")) = False Then

                    If lastData <> myRow("Platform").ToString Then
                        Platform.Items.Add(myRow("Platform").ToString)
                    End If

                    lastData = myRow("Platform").ToString

                End If

            Next
            MyDataSet.Dispose()
            BizUser = Nothing
        End If
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim MyDataSet As System.Data.DataSet
        Dim BizUser As Object
        Dim Item(4) As Object

        ' Database is refilled only when all three upper lists have a selection. Otherwise its
        ' earlier items stay as they were.
        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False And IsNothing(Platform.SelectedItem) = False Then
            Dim myRow As System.Data.DataRow
            Dim lastData As String
            lastData = ""

            BizUser = CreateObject("BizClass.NET")
            ' Adds the Platform match to the same filter and reads the DB column, sorted
            ' ascending.
            MyDataSet = BizUser.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Database is cleared here, after the query, so an error raised by EAGet leaves the
            ' old list in place.
            Database.Items.Clear()
            Database.Items.Add(" ")
            For Each myRow In MyDataSet.Tables(0).Rows

                If IsDBNull(myRow("DB")) = False Then

                    If lastData <> myRow("DB").ToString Then
                        Database.Items.Add(myRow("DB").ToString)
                    End If

                    lastData = myRow("DB").ToString

                End If

            Next
            MyDataSet.Dispose()
            BizUser = Nothing
        End If
        Exit Sub
ErrorHandler:
    End Sub
    '*******************************************************************************************
    'End of Dropdown eventhandlers (changes in value cascades the contents of other fields)
    '*******************************************************************************************

    Private Sub ClearPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearPO.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'If clearpo is clicked - the user wants to start another purchase order.. therefore disable all

        'disabled tabs
        Schedule.Enabled = False
        ' Tabs and actions that need a saved order are disabled until the next save re-enables
        ' them.
        Approvals.Enabled = False
        Associations.Enabled = False
        PreviewPurchaseOrderButton.Enabled = False
        Whiteboard.Enabled = False

        ' If this session holds a lock on an order, the lock row is removed. It must match this
        ' login as owner, the PurchaseOrder module and that order id.
        If IsNothing(Session("RecordLockPurchaseOrderID")) = False Then

            Dim sWhere As String
            Dim SearchString As VariantType
            sWhere = ""
            SearchString = Session("RecordLockPurchaseOrderID")
            ' CInt turns the stored id into a number. A non-numeric id raises an error, which
            ' skips the remaining steps when tracing is off.
            sWhere = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'PurchaseOrder' and EAModuleID = " & CInt(SearchString)
            Dim RecordLock, MyDataSet As Object
            RecordLock = CreateObject("BizClass.NET")
            MyDataSet = RecordLock.EADelete("RecordLock", sWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
            RecordLock = Nothing
        End If

        ' The form fields are cleared before the lock id is dropped from the session.
        Clearfields()
        ' With no lock id left in the session, the page no longer holds any order.
        Session.Remove("RecordLockPurchaseOrderID")
        Exit Sub
ErrorHandler:
    End Sub

End Class
