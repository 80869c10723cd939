' Handles the incident search page: loading results, clearing the search form, navigating to other
' pages and checking permissions. PopulateTable checks read permission on Incident, normalises the
' sort order stored in session, then calls BindData. ClearButton_Click resets every filter
' control, the results grid, paging and related session keys, then refills the attribute and
' product lists through a late-bound "BizClass.NET" object. CheckPermissions uses the same object
' to answer permission questions. Each method sends runtime errors to Err_Handler only when
' session Tracing is "False"; otherwise errors propagate.
Imports System.Data
Imports System.Web.UI.WebControls


Partial Public Class Search
    Inherits System.Web.UI.Page

    'Defect 916
    Public Sub PopulateTable()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler

        'JFIX 595 Begin
        If (CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") = False) Then
            ' The denial is written into ErrorMessage as a client-side VBScript MsgBox. Its text
            ' is looked up in Application state under a key that starts with the session language.
            ' Nothing is bound after this.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'JFIX 595 End

        'JFIX 28 BEGIN
        If Session("gbl_IncidentSortByOrder") = "Ascending" Then
            ' Rewrites "Ascending" to "Asc" and "Descending" to "Desc". The second test sees the
            ' already rewritten value, so "Ascending" becomes "Asc" and then fails the
            ' "Descending" test. Any other value is left unchanged.
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Asc")
        End If
        If Session("gbl_IncidentSortByOrder") = "Descending" Then
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If
        'JFIX 28 END

        'JFIX 36 BEGIN
        BindData()
        'JFIX 36 END
        Exit Sub

errorhandler:
        Err_Handler()
    End Sub
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        GoneOut()
        Response.Redirect("Incident.aspx")
        Exit Sub
errorhandler:
        Err_Handler()

    End Sub
    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        GoneOut()
        Response.Redirect("Contact.aspx")
        Exit Sub
errorhandler:
        Err_Handler()
    End Sub

    Private Sub Company_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        GoneOut()
        Response.Redirect("Company.aspx")
        Exit Sub
errorhandler:
        Err_Handler()
    End Sub

    'JFIXDefect759 begin
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler

        AdvancedSearchCriteria.Text = ""

        Priority.SelectedIndex = 0
        ' After SelectedIndex is set to 0, blanking Text and Value overwrites the first list item
        ' itself. Each list therefore starts with a blank entry, whatever that item held before.
        Priority.SelectedItem.Text = ""
        Priority.SelectedItem.Value = ""

        Statusdropdownlist.SelectedIndex = 0
        Statusdropdownlist.SelectedItem.Text = ""
        Statusdropdownlist.SelectedItem.Value = ""

        IncidentID.Text = ""

        AssignedTo.SelectedIndex = 0
        AssignedTo.SelectedItem.Text = ""
        AssignedTo.SelectedItem.Value = ""

        CompanyDropDown.SelectedIndex = 0
        CompanyDropDown.SelectedItem.Text = ""
        CompanyDropDown.SelectedItem.Value = ""

        ContactName.SelectedIndex = 0
        ContactName.SelectedItem.Text = ""
        ContactName.SelectedItem.Value = ""

        AssignToGroup.SelectedIndex = 0
        AssignToGroup.SelectedItem.Text = ""
        AssignToGroup.SelectedItem.Value = ""

        LastName.Text = ""
        SDate.Text = ""
        EDate.Text = ""

        'JFIX 216 Begin
        DataGrid1.DataSource = Nothing
        'JFIX 216 End

        DataGrid1.CurrentPageIndex = 0
        ' Binding to a Nothing source empties the grid, and the page index goes back to 0.
        DataGrid1.DataBind()

        PageLabel1.Text = ""
        PageLabel1.Visible = False

        DataGrid1.Visible = False

        NumFoundLabel.Text = ""

        NotOperator.Checked = False


        ' Clears the search state kept in session: the redirect markers, the saved grid page and
        ' the saved criteria string.
        Session.Remove("OpenIncidentRedirect")  'JFIX 453
        Session.Remove("Priority1Redirect") 'JFIX 453

        Session.Remove("SearchDatagridPage")


        Session.Remove("gbl_IncidentSearchCriteriaString")


        AttributesList.Items.Clear()
        ' The list is rebuilt with a blank first entry. The names that follow come from both the
        ' predefined and the user attribute tables for Incident. The union removes duplicates, and
        ' the names are sorted.
        AttributesList.Items.Add(" ")

        Dim oEAAttributeDataset As DataSet
        Dim oEAAttDataRow As DataRow
        Dim oEAAttCommand As Object

        oEAAttCommand = CreateObject("BizClass.NET")

        oEAAttributeDataset = oEAAttCommand.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Incident' union select Distinct Attribute from Attribute WHERE EAModule = 'Incident'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID) 'JFIX 584

        For Each oEAAttDataRow In oEAAttributeDataset.Tables(0).Rows
            ' Each attribute name is used as both the item text and its value.
            AttributesList.Items.Add(New ListItem(oEAAttDataRow.Item("AttributeName").ToString, oEAAttDataRow.Item("AttributeName").ToString))
        Next

        oEAAttributeDataset.Dispose()
        oEAAttCommand = Nothing

        ValuesList.Items.Clear()
        ValuesList.Items.Add("")

        Product.Items.Clear()
        Product.Items.Add("")

        Dim oDataSet As DataSet
        Dim oDataRow As DataRow
        Dim oCommand As Object
        oCommand = CreateObject("BizClass.NET")

        oCommand = CreateObject("BizClass.NET")

        ' The filter ends with "Group by Product", which yields one row per product, capped at
        ' 9999 rows. Rows whose EAModule is empty or null also count as Incident.
        oDataSet = oCommand.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) 'JFIX 584

        For Each oDataRow In oDataSet.Tables(0).Rows
            Product.Items.Add(New ListItem(oDataRow.Item("Product").ToString))
        Next

        oDataSet.Dispose()


        ' Version, Platform and Database keep only a blank entry. Only AttributesList and Product
        ' are refilled here.
        Version.Items.Clear()
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        'JFIX 1038 Begin
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
        End If
        'JFIX 1038 End

        Exit Sub
errorhandler:
        Err_Handler()
    End Sub

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim oCommand As Object
        ' For LDAP logins the check runs against the shared LDAP-Agent or LDAP-Contact identity
        ' instead of the individual ID.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        oCommand = CreateObject("BizClass.NET")
        ' If an error is handled before this assignment, the function returns the Boolean default
        ' False, which PopulateTable treats as no permission.
        CheckPermissions = oCommand.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID) 'JFIX 584
        oCommand = Nothing
        Exit Function
errorhandler:
        Err_Handler()
    End Function


End Class
