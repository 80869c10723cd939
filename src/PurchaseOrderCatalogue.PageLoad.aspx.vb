' Builds the purchase order catalogue page on each load. Contact logins are sent back to their
' console page. The status, product and company dropdowns are filled once from the EasyAccess.biz
' component, because the `Items.Count < 1` checks skip them on later postbacks. On the first load,
' the line item whose ID is stored in the session is copied into the edit fields. The grid then
' goes back to its saved page and is bound.
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Math

Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The error trap is set only when the Tracing session value is "False"; any other value
        ' lets errors surface instead of being trapped.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins may not use this page, so they are redirected before any lookups run.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If
        ErrorMessage.Text = ""
        ' Translation runs only on the first request, since the translated text is kept across
        ' postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()
        Dim Rs As New Recordset, Count As Integer, EA As Object
        Dim LineItemID As Object
        Status.ToolTip = "Please select the Status"
        ' A blank first entry means no status is chosen; later, the edit step at 95 overwrites
        ' this entry's text.
        If Status.Items.Count < 1 Then
            EA = CreateObject("EasyAccess.biz")
            Rs = EA.getStatusList("PurchaseOrderLineItem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Clear()
            Status.Items.Add(" ")
            If Not Rs.EOF Then Rs.MoveFirst()
            Do While Not Rs.EOF
                If Not IsDBNull(Rs("Status").Value) Then Status.Items.Add(Rs("Status").Value)
                Rs.MoveNext()
            Loop
            Rs.Close()
            EA = Nothing
        End If
        ' Distinct Tier1 values supply the product list; null and empty-string values are both
        ' skipped.
        If ProductDropDown.Items.Count < 1 Then
            EA = CreateObject("EasyAccess.biz")
            Rs = EA.EASelect("select Distinct Tier1 from LineItem ", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ProductDropDown.Items.Add("")
            If Not Rs.EOF Then Rs.MoveFirst()
            Do While Not Rs.EOF
                If Not IsDBNull(Rs("Tier1").Value) Then
                    If Rs("Tier1").Value <> "" Then ProductDropDown.Items.Add(Rs("Tier1").Value)
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            EA = Nothing
        End If

        ' Agents get companies whose Status or Category is Supplier or Vendor, or is blank or
        ' null. Up to 99999 rows come back, sorted by name, and a row missing its name or ID is
        ' skipped.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            If CompanyDropDownList.Items.Count < 1 Then
                Count = 1
                CompanyDropDownList.Items.Add(New ListItem("", 0))
                EA = CreateObject("EasyAccess.biz")
                Rs = EA.EAGet("Company", "CompanyName, CompanyID, StreetAddress, City, StateProv, Country", _
                                    "Status = 'Supplier' or Status = 'Vendor' or Category = 'Supplier' or Category = 'Vendor' or Status = '' or Category = '' or Status is Null or Category is Null", _
                                     99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then Rs.MoveFirst()
                Do While Not Rs.EOF
                    If Not IsDBNull(Rs("CompanyName").Value) And Not IsDBNull(Rs("CompanyID").Value) Then CompanyDropDownList.Items.Add(New ListItem(Rs("CompanyName").Value, Rs("CompanyID").Value))
                    Rs.MoveNext()
                    Count = Count + 1
                Loop
                Rs.Close()
                EA = Nothing
            End If
        Else
            ' Other logins get only the blank entry, whose value is 0.
            If CompanyDropDownList.Items.Count < 1 Then CompanyDropDownList.Items.Add(New ListItem("", 0))
        End If

        LineItemID = Session("SelectedCatalogueLineItem")
        ' The saved line item is loaded only on the first request, so edits made on a postback are
        ' not overwritten by the stored values.
        If Not LineItemID Is Nothing And Not Page.IsPostBack Then
            EA = CreateObject("EasyAccess.biz")
            rs = EA.EAGet("LineItem", "*", "LineItemID = " & LineItemID, 1 _
                           , "LineItemID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = LineItemID
            If Not Rs.EOF Then
            If Not IsDBNull(Rs("ItemNumber").Value) Then ItemNumber.Text = Rs("ItemNumber").Value
            If Not IsDBNull(Rs("PartNumber").Value) Then PartNumber.Text = Rs("PartNumber").Value
            If Not IsDBNull(Rs("QuantityRequested").Value) Then QuantityRequested.Text = Rs("QuantityRequested").Value
            If Not IsDBNull(Rs("ItemCost").Value) Then ItemCost.Text = Rs("ItemCost").Value
            If Not IsDBNull(Rs("Amount").Value) Then LineItemAmount.Text = Rs("Amount").Value
            If Not IsDBNull(Rs("DateReceived").Value) Then DateReceived.Text = Rs("DateReceived").Value
            If Not IsDBNull(Rs("ReceivedBy").Value) Then ReceivedBy.Text = Rs("ReceivedBy").Value
            If Not IsDBNull(Rs("QuantityReceived").Value) Then QuantityReceived.Text = Rs("QuantityReceived").Value
            If Not IsDBNull(Rs("ReceivedCost").Value) Then ReceivedCost.Text = Rs("ReceivedCost").Value
            If Not IsDBNull(Rs("Description").Value) Then Description.Text = Rs("Description").Value
            ' The first company entry is overwritten with the record's name and ID rather than
            ' searched for in the list. For an agent, the blank entry at index 0 becomes the
            ' record's company, and the list keeps that company under its own entry too.
            If Not IsDBNull(Rs("CompanyName").Value) Then
                If CompanyDropDownList.Items.Count < 1 Then CompanyDropDownList.Items.Add("")
                CompanyDropDownList.SelectedIndex = 0
                CompanyDropDownList.SelectedItem.Text() = Rs("CompanyName").Value
                CompanyDropDownList.SelectedItem.Value() = Rs("CompanyID").Value
            End If
            If Not IsDBNull(Rs("Status").Value) Then Status.Items(0).Text = Rs("Status").Value
            ' DBID was just set from LineItemID, so this runs whenever that ID is not empty. It
            ' relabels the add button from the Application text stored under the language plus "
            ' Modify Line Item" and enables removal.
            If DBID.Text <> "" Then AddToCatalogue.Text = Application(Session("Language") & " Modify Line Item") : RemoveLineItem.Enabled = True
            If Not IsDBNull(Rs("Tier1").Value) Then Product.Text = Rs("Tier1").Value
            If Not IsDBNull(Rs("Tier2").Value) Then Version.Text = Rs("Tier2").Value
            If Not IsDBNull(Rs("Tier3").Value) Then Platform.Text = Rs("Tier3").Value
            If Not IsDBNull(Rs("Tier4").Value) Then Database.Text = Rs("Tier4").Value
            End If
            Rs.Close()
            EA = Nothing
        End If

        ' The session page index is restored before BindData, so the grid reopens on the page the
        ' user last viewed.
        If Not IsNothing(Session("PurchaseOrderCatalogueItemDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderCatalogueItemDatagridPage")
        End If
        BindData()
        Exit Sub

' A trapped error ends the load silently, so the steps after the failure, including BindData, do
' not run.
ErrorHandler:
        Exit Sub
    End Sub

End Class
