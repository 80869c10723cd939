' Event handlers for cascading drop-down lists on the search page. Choosing an attribute fills the
' values list. Choosing a product, then a version, then a platform each refills the next list down
' (version, then platform, then database) from an object created with ProgID "EasyAccess.biz",
' passing the session's login type, login ID and session ID with each query. Each change clears
' the lists below it, so choices left over from an earlier selection are dropped. A positive
' numeric incident number typed into the lookup box is stored in session state before the page
' redirects to the service request page.
Option Strict Off
Option Explicit On 

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class PreDefinedServiceRequestSearch
    Inherits System.Web.UI.Page

    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        ' When Session("Tracing") is "False", any runtime error jumps to ErrorTrap, which ends the
        ' handler quietly. Otherwise errors propagate. The other dropdown handlers use the same
        ' pattern.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        ' A request without a LoggedIn session value is sent to the login page with a timeout
        ' flag.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim oRecordset As New ADODB.Recordset
        Dim oFld As ADODB.Field
        Dim NewAttributeValue As Object
        Dim NewAttributeName As Object

        ' The lookup runs only when the selected item has a non-blank value. A blank value leaves
        ' ValuesList untouched. Because this uses And rather than AndAlso, both conditions are
        ' always evaluated.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then

            NewAttributeValue = AttributesList.SelectedItem.Value
            NewAttributeName = AttributesList.SelectedItem.Text

            ValuesList.Items.Clear()
            ' A single-space item goes first so the list starts with an empty choice.
            ValuesList.Items.Add(" ")

            Dim oBiz As Object
            oBiz = CreateObject("EasyAccess.biz")
            ' Single quotes in the attribute name are doubled so it fits inside the SQL literal,
            ' e.g. O'Neil becomes O''Neil. The UNION merges values from PreDefinedAttribute and
            ' Attribute, removes duplicates and sorts them ascending.
            oRecordset = oBiz.EASelect("Select Distinct AttributeValue FROM PreDefinedAttribute WHERE EAModule = 'Incident' and " &
                                       "AttributeName = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") &
                                       "' union select Distinct AttributeValue from Attribute WHERE EAModule = 'Incident' " &
                                       " and Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' ORDER BY AttributeValue ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRecordset.EOF Then
                Do While oRecordset.EOF = False
                    ' Each attribute value serves as both the item's text and its value.
                    ValuesList.Items.Add(New ListItem(oRecordset.Fields("AttributeValue").Value, oRecordset.Fields("AttributeValue").Value))
                    oRecordset.MoveNext()
                Loop
            End If

            oRecordset.Close()
            oBiz = Nothing
        End If
ErrorTrap:
    End Sub

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim oRecordset As New ADODB.Recordset
        Dim oFld As ADODB.Field
        Dim OldVersion As String = ""
        Dim NewProduct As Object

        Dim oBiz As Object

        NewProduct = Product.SelectedItem.Value

        ' A new product makes version, platform and database meaningless, so all three reset to
        ' the single blank entry.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False Then
            Version.Items.Clear()
            Version.Items.Add(" ")

            oBiz = CreateObject("EasyAccess.biz")
            ' Reads Version from Categorizations for rows whose module is Incident, Change, empty
            ' or null, up to 9999 rows, ordered by Version.
            oRecordset = oBiz.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule='Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "')", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If oRecordset.EOF = False Then
                oRecordset.MoveFirst()
            End If

            ' Rows arrive sorted, so duplicates sit next to each other. Comparing each row with
            ' the last kept value adds each version once: 1.0, 1.0, 2.0 yields 1.0 and 2.0. Null
            ' rows are skipped and do not reset OldVersion.
            Do While oRecordset.EOF = False
                If IsDBNull(oRecordset.Fields("Version").Value) = False Then
                    If Not (OldVersion = oRecordset.Fields("Version").Value) Then
                        Version.Items.Add(oRecordset.Fields("Version").Value)
                    End If
                    OldVersion = oRecordset.Fields("Version").Value
                End If
                oRecordset.MoveNext()
            Loop

            oRecordset.Close()
            oBiz = Nothing
        End If
ErrorTrap:
    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim oRecordset As New ADODB.Recordset
        Dim oFld As ADODB.Field
        Dim OldPlatform As String = ""
        Dim NewVersion As Object
        Dim oBiz As Object

        ' A version change resets only platform and database. The version list keeps its items and
        ' selection.
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False Then
            oBiz = CreateObject("EasyAccess.biz")

            ' Same filter as the product handler, narrowed further by the chosen version.
            oRecordset = oBiz.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule='Change' or EAModule = '' or EAModule is Null) and (Product = '" &
                                     Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "')", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If oRecordset.EOF = False Then
                oRecordset.MoveFirst()
            End If

            Do While oRecordset.EOF = False
                If IsDBNull(oRecordset.Fields("Platform").Value) = False Then
                    ' The same adjacent-duplicate check as for versions keeps each platform once.
                    If Not (OldPlatform = oRecordset.Fields("Platform").Value) Then
                        Platform.Items.Add(oRecordset.Fields("Platform").Value)
                    End If
                    OldPlatform = oRecordset.Fields("Platform").Value
                End If
                oRecordset.MoveNext()
            Loop
            oRecordset.Close()
            oBiz = Nothing
        End If
ErrorTrap:
    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim oRecordset As New ADODB.Recordset
        Dim oFld As ADODB.Field
        Dim OldDB As String = ""
        Dim NewPlatform As Object
        Dim oBiz As Object

        ' Only the database list depends on the platform, so it is the only list cleared here.
        Database.Items.Clear()
        Database.Items.Add(" ")

        If IsNothing(Product.SelectedItem) = False And IsNothing(Version.SelectedItem) = False And IsNothing(Platform.SelectedItem) = False Then
            oBiz = CreateObject("EasyAccess.biz")

            ' Product, version and platform together narrow the DB values, each with its quotes
            ' doubled.
            oRecordset = oBiz.EAGet("Categorizations", "DB", "(EAModule='Incident' or EAModule='Change' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "')", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If oRecordset.EOF = False Then
                oRecordset.MoveFirst()
            End If
            Do While oRecordset.EOF = False
                If IsDBNull(oRecordset.Fields("DB").Value) = False Then

                    ' Sorted input lets this skip repeated DB values by comparing with the
                    ' previous one.
                    If Not (OldDB = oRecordset.Fields("DB").Value) Then
                        Database.Items.Add(oRecordset.Fields("DB").Value)
                    End If
                    OldDB = oRecordset.Fields("DB").Value
                End If
                oRecordset.MoveNext()
            Loop
            oRecordset.Close()
            oBiz = Nothing
        End If
ErrorTrap:
    End Sub

    Private Sub IncidentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentLookup.Click
        ' The lookup proceeds only for a numeric ID greater than zero. Input such as "0", "-3" or
        ' "abc" does nothing and the page stays as it is.
        If Not IsNothing(Incident) Then
            If IsNumeric(IncidentID.Text) Then
                If Val(IncidentID.Text) > 0 Then
                    ' This local variable shadows the textbox, so Me.IncidentID is needed to reach
                    ' the control.
                    Dim IncidentID As Object
                    IncidentID = Me.IncidentID.Text
                    GoneOut()
                    ClearDirtyData()
                    ' The session key is replaced with the typed ID before the page redirects to
                    ' PreDefinedServiceRequest.aspx.
                    Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
                    Session.Add("RecordLockPreDefinedServiceRequestIDTryAndGetLock", IncidentID)
                    Response.Redirect("PreDefinedServiceRequest.aspx")
                End If
            End If
        End If
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Incident_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Incident.Click
        ' Unlike IncidentLookup, this opens the request page without storing any ID in session.
        Response.Redirect("PreDefinedServiceRequest.aspx")
    End Sub
End Class
