Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Purchase orders: one test a job, then the rules they rest on.</summary>
Public Class PurchaseOrderTests

    ''' <summary>
    ''' Builds a dictionary from alternating key and value arguments. For example, F("a", "1", "b",
    ''' "2") gives {a: 1, b: 2}. A trailing key with no value is dropped, because the loop stops at
    ''' Length - 2. A repeated key keeps its last value. No arguments give an empty dictionary,
    ''' which callers use where no field changes.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Returns the text of the first MsgBox call in the page, up to the next double quote, with
    ''' surrounding blanks trimmed. The parenthesis after MsgBox is optional. If the page raises no
    ''' message, the failed match yields "", which is what the tests compare against when no error
    ''' is expected.
    ''' </summary>
    Private Shared Function Message(html As String) As String
        Return Regex.Match(html, "MsgBox\s*\(?\s*""\s*([^""]*)").Groups(1).Value.Trim()
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>
    ''' Drops the first eight digits of the tick count and keeps the fast-changing low-order digits.
    ''' This gives a short numeric tag that makes each run's order numbers, item numbers and file
    ''' names distinct.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>The value of an option shown with text in the select named name.</summary>
    Private Shared Function OptionValue(html As String, name As String, text As String) As String
        ' Takes the inner markup of the select whose name attribute matches exactly. The lazy
        ' match stops at the first closing select tag, and Singleline lets options span lines.
        Dim sel = Regex.Match(html, "<select[^>]*name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Finds the option whose visible text, ignoring surrounding whitespace, equals text, and
        ' returns its decoded value attribute. For example, value="7" with text I12 Supplier gives
        ' "7". If either the select or the option is missing, the result is "", and that empty
        ' value is what gets posted.
        Return Net.WebUtility.HtmlDecode(Regex.Match(sel, "<option[^>]*value=""([^""]*)""[^>]*>\s*" & Regex.Escape(text) & "\s*<").Groups(1).Value)
    End Function

    Private Shared Function Options(html As String, name As String) As List(Of String)
        Dim sel = Regex.Match(html, "<select[^>]*name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Lists the decoded, trimmed visible texts of every option in page order, not their
        ' values. A missing select gives an empty list, so a Contains assertion on it fails.
        Return Regex.Matches(sel, "<option[^>]*>([^<]*)<").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value).Trim()).ToList()
    End Function

    Private Shared Function Field(html As String, name As String) As String
        ' Matches only an input tag whose name equals name exactly, so "Address" never picks up
        ' "BillingAddress". This also reads button captions, since buttons here are input tags.
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>").Value
        ' The leading whitespace keeps attributes that merely end in "value" from matching. With
        ' no input tag or no value attribute, the result is "".
        Return Net.WebUtility.HtmlDecode(Regex.Match(tag, "\svalue=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Used as the login ID, as the approver name in the approval tests, and to find the agent's
    ''' integer ID for favourites.
    ''' </summary>
    Private Const Agent As String = "i12tester"

    ''' <summary>A logged-in agent of the Administrators group whose browser sends a Referer.</summary>
    Private Shared Function Login(Optional referer As String = "Console.aspx") As WebSession
        ' Creates the tester agent only when absent, so repeated runs reuse one row.
        If Db("SELECT count(*) FROM Agents WHERE AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES (@p0, 'Purchase order tester', 'i12', 'Logged Out', 'English', 'i12tester@localhost', 'Available') RETURNING 1", Agent)
        End If
        ' Runs on every login and resets the password and the language. This puts the agent back
        ' in English after the French preview test changes it through the agent console.
        Db("UPDATE Agents SET AgentPassword = 'i12', Language = 'English' WHERE AgentID = @p0 RETURNING 1", Agent)
        ' Membership in group 1 is added once and kept.
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = 1 AND AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0) RETURNING 1", Agent)
        End If
        Dim s As New WebSession()
        ' The Referer must be in place before the login request, because it is set on the shared
        ' client and is sent with every later request of this session.
        SetReferer(s, referer)
        s.Login(Agent, "i12")
        Return s
    End Function

    Private Shared Sub SetReferer(s As WebSession, page As String)
        ' Reads the session's non-public Client field by reflection. If WebSession has no such
        ' instance field, GetField returns Nothing and GetValue throws. The header set next stays
        ' on all later requests of this session until it is set again.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & page)
    End Sub

    ''' <summary>The supplier, ship-to and bill-to companies with their contacts (the tests' own rows).</summary>
    Private Shared Sub EnsureCompanies()
        ' Both companies are inserted only if missing. The rows are left in place and shared by
        ' every test.
        For Each c In {"I12 Supplier", "I12 Ship Co"}
            If Db("SELECT count(*) FROM Company WHERE CompanyName = @p0", c) = "0" Then Db("INSERT INTO Company (CompanyName) VALUES (@p0) RETURNING 1", c)
        Next
        ' Each row holds the contact ID, company, e-mail, street and city. The ship-to and bill-to
        ' contacts both belong to I12 Ship Co, which is why the attention-to list for that company
        ' holds i12ship and never i12sup.
        For Each row In {({"i12sup", "I12 Supplier", "sup@i12.test", "1 Supply Rd", "Supplytown"}),
                         ({"i12ship", "I12 Ship Co", "ship@i12.test", "2 Ship St", "Shipville"}),
                         ({"i12bill", "I12 Ship Co", "bill@i12.test", "3 Bill Ave", "Billburg"})}
            If Db("SELECT count(*) FROM Contact WHERE ContactID = @p0", row(0)) = "0" Then
                Db("INSERT INTO Contact (ContactID, CompanyName, EMail, Phone, StreetAddress, City, StateProv, PCode) VALUES (@p0, @p1, @p2, '555', @p3, @p4, 'ON', 'Z1') RETURNING 1", row(0), row(1), row(2), row(3), row(4))
            End If
        Next
    End Sub

    ''' <summary>A new order through the page (page is PurchaseOrder or ServiceRequestPurchaseOrder): supplier and its
    ''' contact, ship-to company and attention-to, bill-to company and attention-to; its ID.</summary>
    Private Shared Function CreateOrder(s As WebSession, number As String, Optional page As String = "PurchaseOrder.aspx") As Integer
        ' The companies must exist before the page is loaded, or the option lookups below return
        ' "".
        EnsureCompanies()
        Dim html = s.GetPage(page)
        ' ClearPO empties the form first, so values from an order the session opened earlier are
        ' not carried into this one.
        html = s.PostBack(page, Nothing, "ClearPO")
        ' Supplier and BillingCompany are posted with the value of the option that shows the
        ' company name, while Company and the attention-to lists take the names themselves. Each
        ' change is posted as its own step, and the next list is filled from the html it returns.
        html = s.PostBack(page, F("Supplier", OptionValue(html, "Supplier", "I12 Supplier")), Nothing, "Supplier")
        html = s.PostBack(page, F("SupplierContact", "i12sup"), Nothing, "SupplierContact")
        html = s.PostBack(page, F("Company", "I12 Ship Co"), Nothing, "Company")
        html = s.PostBack(page, F("AttentionTo", "i12ship"), Nothing, "AttentionTo")
        ' The billing lists only appear after this button replaces the shipping fields, so the two
        ' billing steps must come after it.
        html = s.PostBack(page, Nothing, "BillingInformationButton")
        html = s.PostBack(page, F("BillingCompany", OptionValue(html, "BillingCompany", "I12 Ship Co")), Nothing, "BillingCompany")
        html = s.PostBack(page, F("BillingAttentionTo", "i12bill"), Nothing, "BillingAttentionTo")
        ' The number, summary and a numeric shipping cost are filled in and saved in one post.
        html = s.PostBack(page, F("PurchaseOrderNumber", number, "POSummary", "Order " & number, "ShippingCost", "5"), "SavePurchaseOrder")
        ' Reads the ID back by order number and takes the largest. A number used twice therefore
        ' yields the newest order.
        Return CInt(Db("SELECT max(PurchaseOrderID) FROM PurchaseOrder WHERE PurchaseOrder = @p0", number))
    End Function

    <Fact> Public Sub OrderIsCreatedFoundChangedAndDeletedWithItsLines()
        OrderJob("PurchaseOrder.aspx")
    End Sub

    <Fact> Public Sub ServiceRequestOrderIsCreatedFoundChangedAndDeletedWithItsLines()
        OrderJob("ServiceRequestPurchaseOrder.aspx")
    End Sub

    ''' <summary>An order of page P created for a supplier with its addresses, found, changed, deleted with its lines.</summary>
    Private Shared Sub OrderJob(P As String)
        ' The steps below mirror CreateOrder, but assert after each change what the page filled
        ' in.
        Dim s = Login()
        EnsureCompanies()
        Dim html = s.GetPage(P)
        ' The attention-to lists follow their company, and an attention-to fills its address.
        html = s.PostBack(P, F("Supplier", OptionValue(html, "Supplier", "I12 Supplier")), Nothing, "Supplier")
        ' Picking the supplier must fill its contact list before a contact can be chosen.
        Assert.Contains("i12sup", Options(html, "SupplierContact"))
        html = s.PostBack(P, F("SupplierContact", "i12sup"), Nothing, "SupplierContact")
        Assert.Equal("sup@i12.test", Field(html, "ContactEmail"))
        html = s.PostBack(P, F("Company", "I12 Ship Co"), Nothing, "Company")
        Assert.Contains("i12ship", Options(html, "AttentionTo"))
        Assert.DoesNotContain("i12sup", Options(html, "AttentionTo"))
        html = s.PostBack(P, F("AttentionTo", "i12ship"), Nothing, "AttentionTo")
        Assert.Equal("2 Ship St", Field(html, "Address"))
        html = s.PostBack(P, Nothing, "BillingInformationButton")
        ' After the billing button, the shipping Address input is no longer on the page.
        Assert.DoesNotContain("name=""Address""", html)
        html = s.PostBack(P, F("BillingCompany", OptionValue(html, "BillingCompany", "I12 Ship Co")), Nothing, "BillingCompany")
        Assert.Contains("i12bill", Options(html, "BillingAttentionTo"))
        html = s.PostBack(P, F("BillingAttentionTo", "i12bill"), Nothing, "BillingAttentionTo")
        Assert.Equal("3 Bill Ave", Field(html, "BillingAddress"))
        ' The mistake: a shipping cost that is no number.
        Dim number = "PO-" & Stamp()
        ' "five" must be refused with a message, and the check on the next line shows nothing was
        ' stored.
        html = s.PostBack(P, F("PurchaseOrderNumber", number, "POSummary", "Paper", "ShippingCost", "five"), "SavePurchaseOrder")
        Assert.Equal("The Shipping Cost must be a number.", Message(html))
        Assert.Equal("0", Db("SELECT count(*) FROM PurchaseOrder WHERE PurchaseOrder = @p0", number))
        html = s.PostBack(P, F("PurchaseOrderNumber", number, "POSummary", "Paper", "ShippingCost", "5"), "SavePurchaseOrder")
        ' The same form saved again with a numeric cost creates the order. The joined columns then
        ' check that each chosen supplier, contact and address reached its own column.
        Dim id = CInt(Db("SELECT max(PurchaseOrderID) FROM PurchaseOrder WHERE PurchaseOrder = @p0", number))
        Assert.Equal("I12 Supplier|i12sup|i12ship|2 Ship St|I12 Ship Co|i12bill|3 Bill Ave",
                     Db("SELECT concat_ws('|', Supplier, SupplierContact, AttentionTo, Address, BillingCompany, BillingContact, BillingAddress) FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' Found by the search (supplier) and opened.
        Dim SP = P.Replace(".aspx", "Search.aspx")
        ' SP is the search page derived from the order page, for example PurchaseOrder.aspx
        ' becomes PurchaseOrderSearch.aspx.
        html = s.GetPage(SP)
        html = s.PostBack(SP, F("Supplier", OptionValue(html, "Supplier", "I12 Supplier")), "QuickSearch")
        ' The result grid must hold a postback link for the new order's ID. An empty target fails
        ' the next assertion.
        Dim target = WebSession.LinkTarget(html, id.ToString())
        Assert.NotEqual("", target)
        html = s.PostBack(SP, Nothing, Nothing, target)
        ' Following the link lands on the order page itself, showing the saved number.
        Assert.EndsWith(P, s.Url.AbsolutePath)
        Assert.Equal(number, Field(html, "PurchaseOrderNumber"))
        ' Changed.
        html = s.PostBack(P, F("POSummary", "Paper and toner"), "SavePurchaseOrder")
        Assert.Equal("Paper and toner", Db("SELECT Summary FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' Deleted with its lines, after Yes.
        Db("INSERT INTO LineItem (PurchaseOrderID, EAModule, ItemNumber) VALUES (@p0, 'PurchaseOrder', 'L1') RETURNING 1", id)
        html = s.PostBack(P, Nothing, "DeletePurchaseOrder")
        ' The first press does not delete. It turns the button's caption into the confirmation
        ' question, and only Yes removes the order.
        Assert.Equal("Are you sure?", Field(html, "DeletePurchaseOrder"))
        html = s.PostBack(P, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' The order and its line are both gone.
        Assert.Equal("0", Db("SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p0", id))
    End Sub

    ''' <summary>The __doPostBack target of the grid link showing text and the name of the catalogue row's control.</summary>
    Private Shared Function RowControl(html As String, rowText As String, control As String) As String
        ' Scans each table row, up to the first closing row tag. The first row containing rowText,
        ' as a substring, gives the name attribute of the control whose name ends in control. The
        ' control text goes into the pattern unescaped. With no such row, the result is "".
        For Each row As Match In Regex.Matches(html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            If row.Groups(1).Value.Contains(rowText) Then Return Regex.Match(row.Groups(1).Value, "name=""([^""]*" & control & ")""").Groups(1).Value
        Next
        Return ""
    End Function

    <Fact> Public Sub LineItemsAddedFromCatalogueAndByHandRemovedTotalsFollow()
        LineItemsJob("PurchaseOrder.aspx")
    End Sub

    <Fact> Public Sub ServiceRequestOrderLineItemsAddedFromCatalogueAndByHandRemoved()
        LineItemsJob("ServiceRequestPurchaseOrder.aspx")
    End Sub

    ''' <summary>
    ''' Runs the same checks for either order page. L is its line-item page, for example
    ''' PurchaseOrderLineItems.aspx.
    ''' </summary>
    Private Shared Sub LineItemsJob(page As String)
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-L" & Stamp(), page)
        Dim L = page.Replace(".aspx", "LineItems.aspx")
        ' The Schedule button moves from the order to its line items, and the next assertion
        ' checks where the session landed.
        Dim html = s.PostBack(page, Nothing, "Schedule")
        Assert.EndsWith(L, s.Url.AbsolutePath)
        html = s.PostBack(L, Nothing, "ShowPOLineItems")
        ' By hand, after the mistake of a quantity that is no number.
        html = s.PostBack(L, F("ItemNumber", "PEN", "PartNumber", "P-1", "Status", "Requested", "QuantityRequested", "three", "ItemCost", "2.5", "Description", "Pens"), "AddLineItem")
        Assert.Equal("Please enter the Quantity as a Number.", Message(html))
        html = s.PostBack(L, F("ItemNumber", "PEN", "PartNumber", "P-1", "Status", "Requested", "QuantityRequested", "3", "ItemCost", "2.5", "Description", "Pens"), "AddLineItem")
        ' The amount is quantity times cost, 3 × 2.5 = 7.5.
        Assert.Equal("7.5", Db("SELECT Amount FROM LineItem WHERE PurchaseOrderID = @p0 AND ItemNumber = 'PEN'", id))
        ' A catalogue item of the supplier, then picked from the catalogue with a quantity.
        ' (Named to sort first in the catalogue grid, which shows the supplier's items by item number, 20 a page.)
        Dim cat = "0STAPLER" & Stamp()
        html = s.PostBack(L, Nothing, "ShowPOLineItems")
        ' A line saved with status Catalogue through AddToCatalogue becomes a catalogue entry for
        ' the open order's supplier. The tests find such entries by a negative LineItemID.
        html = s.PostBack(L, F("ItemNumber", cat, "PartNumber", "S-1", "Status", "Catalogue", "QuantityRequested", "1", "ItemCost", "4", "Description", "Stapler"), "AddToCatalogue")
        Assert.Equal("I12 Supplier", Db("SELECT CompanyName FROM LineItem WHERE ItemNumber = @p0 AND LineItemID < 0", cat))
        html = s.PostBack(L, Nothing, "ShowItemCatalogue")
        ' The checkbox and quantity box names come from the grid row showing the new item, and
        ' they are posted as form fields by those names.
        Dim check = RowControl(html, cat, "CheckBox1"), qty = RowControl(html, cat, "TextBox1")
        Assert.NotEqual("", check)
        html = s.PostBack(L, F(check, "on", qty, "2"), "AddLineItem")
        ' Picking 2 of an item costing 4 stores quantity 2 and amount 8 on the order.
        Assert.Equal("2|8", Db("SELECT concat_ws('|', QuantityRequested, Amount) FROM LineItem WHERE PurchaseOrderID = @p0 AND ItemNumber = @p1", id, cat))
        ' Removing the catalogue entry leaves the copy on the order, which has a non-negative ID.
        Db("DELETE FROM LineItem WHERE ItemNumber = @p0 AND LineItemID < 0 RETURNING 1", cat)
        ' The total follows a changed quantity.
        html = s.PostBack(L, Nothing, "ShowPOLineItems")
        ' LineItemID is the link text used to open this line in the grid.
        Dim lineId = Db("SELECT LineItemID FROM LineItem WHERE PurchaseOrderID = @p0 AND ItemNumber = @p1", id, cat)
        Dim link = WebSession.LinkTarget(html, lineId)
        html = s.PostBack(L, Nothing, Nothing, link)
        ' Changing the quantity posts back as a change of that box. The amount is recalculated on
        ' the page before any save: 5 × 4 = 20.
        html = s.PostBack(L, F("QuantityRequested", "5"), Nothing, "QuantityRequested")
        Assert.Equal("20", Field(html, "LineItemAmount"))
        ' Saving stores the recalculated amount.
        html = s.PostBack(L, F("QuantityRequested", "5"), "AddLineItem")
        Assert.Equal("20", Db("SELECT Amount FROM LineItem WHERE LineItemID = @p0", CInt(lineId)))
        ' Removed after Yes.
        html = s.PostBack(L, Nothing, Nothing, link)
        html = s.PostBack(L, Nothing, "RemoveLineItem")
        ' After Remove, the Yes button must be enabled so the removal can be confirmed.
        Assert.DoesNotContain("disabled", Regex.Match(html, "<input[^>]*name=""Yes""[^>]*>").Value)
        html = s.PostBack(L, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM LineItem WHERE LineItemID = @p0", CInt(lineId)))
        ' Only the PEN line added by hand remains.
        Assert.Equal("1", Db("SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p0", id))
    End Sub

    ' A cost that is no number is asked for again; a removal answered No can be asked again.
    <Fact> Public Sub LineItemCostThatIsNoNumberRefusedAndRemovalAnsweredNo()
        ' The checks run on the plain order page only.
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-N" & Stamp())
        Dim L = "PurchaseOrderLineItems.aspx"
        ' Schedule leads from the order to its line items. The response is not needed, because the
        ' next call posts to the line-item page.
        s.PostBack("PurchaseOrder.aspx", Nothing, "Schedule")
        Dim html = s.PostBack(L, Nothing, "ShowPOLineItems")
        html = s.PostBack(L, F("ItemNumber", "PEN", "PartNumber", "P-1", "Status", "Requested", "QuantityRequested", "3", "ItemCost", "two", "Description", "Pens"), "AddLineItem")
        ' A cost of "two" is answered with this message and no line is stored.
        Assert.Equal("Please enter the Item Cost.", Message(html))
        Assert.Equal("0", Db("SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p0", id))
        s.PostBack(L, F("ItemNumber", "PEN", "PartNumber", "P-1", "Status", "Requested", "QuantityRequested", "3", "ItemCost", "2", "Description", "Pens"), "AddLineItem")
        html = s.PostBack(L, Nothing, "ShowPOLineItems")
        ' Opens the only line of the order through its grid link, whose text is the line's ID.
        html = s.PostBack(L, Nothing, Nothing, WebSession.LinkTarget(html, Db("SELECT LineItemID FROM LineItem WHERE PurchaseOrderID = @p0", id)))
        s.PostBack(L, Nothing, "RemoveLineItem")
        ' No ends the removal. The Remove button must be enabled again afterwards, and the second
        ' removal then confirmed with Yes deletes the line.
        html = s.PostBack(L, Nothing, "No")
        Assert.DoesNotContain("disabled", Regex.Match(html, "<input[^>]*name=""RemoveLineItem""[^>]*>").Value)
        s.PostBack(L, Nothing, "RemoveLineItem")
        s.PostBack(L, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p0", id))
    End Sub

    <Fact> Public Sub CatalogueItemsFilteredAndAFavouritePicked()
        CatalogueJob("PurchaseOrder.aspx")
    End Sub

    <Fact> Public Sub ServiceRequestOrderCatalogueFilteredAndAFavouritePicked()
        CatalogueJob("ServiceRequestPurchaseOrder.aspx")
    End Sub

    Private Shared Sub CatalogueJob(page As String)
        Dim s = Login()
        EnsureCompanies()
        ' The shared tag makes both the item number and the product name unique to this run, so
        ' the product filter below matches this item alone.
        Dim tag = Stamp(), item = "LAMP" & tag, product = "Lamps" & tag
        Dim C = "PurchaseOrderCatalogue.aspx"
        Dim html = s.GetPage(C)
        ' The supplier's option value is kept, because it is also what the catalogue entry stores
        ' as CompanyID.
        Dim supplier = OptionValue(html, "CompanyDropDownList", "I12 Supplier")
        html = s.PostBack(C, F("CompanyDropDownList", supplier), Nothing, "CompanyDropDownList")
        ' The mistake: no item cost.
        html = s.PostBack(C, F("ItemNumber", item, "PartNumber", "L-1", "Description", "Desk lamp", "ItemCost", "", "Status", "Catalogue", "Product", product), "AddToCatalogue")
        ' An empty item cost is refused.
        Assert.Equal("Please enter the Item Cost.", Message(html))
        html = s.PostBack(C, F("ItemNumber", item, "PartNumber", "L-1", "Description", "Desk lamp", "ItemCost", "12", "Status", "Catalogue", "Product", product), "AddToCatalogue")
        ' The entry records the supplier's name, its ID as posted and the product in Tier1.
        Assert.Equal("I12 Supplier|" & supplier & "|" & product, Db("SELECT concat_ws('|', CompanyName, CompanyID, Tier1) FROM LineItem WHERE ItemNumber = @p0 AND LineItemID < 0", item))
        ' Filtered by supplier on the catalogue page.
        html = s.GetPage(C)
        ' Choosing the other company must hide the item, and choosing the supplier again shows it.
        html = s.PostBack(C, F("CompanyDropDownList", OptionValue(html, "CompanyDropDownList", "I12 Ship Co")), Nothing, "CompanyDropDownList")
        Assert.DoesNotContain(item, html)
        html = s.PostBack(C, F("CompanyDropDownList", supplier), Nothing, "CompanyDropDownList")
        Assert.Contains(item, html)
        ' Filtered by product in an order's catalogue view, made a favourite, and picked from the favourites.
        Dim id = CreateOrder(s, "PO-F" & tag, page)
        Dim L = page.Replace(".aspx", "LineItems.aspx")
        html = s.PostBack(page, Nothing, "Schedule")
        html = s.PostBack(L, Nothing, "ShowItemCatalogue")
        ' Filtering by the run's own product must leave exactly one selectable row, which the
        ' checkbox count checks.
        html = s.PostBack(L, F("ProductDropDown", product), Nothing, "ProductDropDown")
        Assert.Contains(item, html)
        Assert.Equal(1, Regex.Matches(html, "name=""[^""]*CheckBox1""").Count)
        ' Adding to favourites stores an Association from the agent, by its integer AgentIDInt, to
        ' the line item.
        html = s.PostBack(L, F(RowControl(html, item, "CheckBox1"), "on"), "AddToMyFavorites")
        ' Read before any order line with this item number exists, so the only row found is the
        ' catalogue entry.
        Dim lineId = Db("SELECT LineItemID FROM LineItem WHERE ItemNumber = @p0", item)
        Assert.Equal("1", Db("SELECT count(*) FROM Association WHERE EAModule = 'Agent' AND AssociatedEAModule = 'LineItem' AND AssociatedEAModuleID = @p0 AND EAModuleID = (SELECT AgentIDInt FROM Agents WHERE AgentID = @p1)", CInt(lineId), Agent))
        html = s.PostBack(L, Nothing, "ShowMyFavorites")
        Assert.Contains(item, html)
        ' Picked from the favourites with quantity 2 at a cost of 12, giving an amount of 24 on
        ' the order.
        html = s.PostBack(L, F(RowControl(html, item, "CheckBox1"), "on", RowControl(html, item, "TextBox1"), "2"), "AddLineItem")
        Assert.Equal("2|24", Db("SELECT concat_ws('|', QuantityRequested, Amount) FROM LineItem WHERE PurchaseOrderID = @p0 AND ItemNumber = @p1", id, item))
    End Sub

    ' A received quantity typed with a decimal comma is saved like the other quantities.
    <Fact> Public Sub CatalogueItemTakesAReceivedQuantityWithADecimalComma()
        Dim s = Login()
        Dim item = "LAMPR" & Stamp()
        Dim C = "PurchaseOrderCatalogue.aspx"
        s.GetPage(C)
        ' No supplier is chosen on this page, and only the stored quantity is checked.
        s.PostBack(C, F("ItemNumber", item, "PartNumber", "L-2", "Description", "Desk lamp", "ItemCost", "12", "QuantityReceived", "2,5", "Status", "Catalogue"), "AddToCatalogue")
        ' "2,5" is stored as 2.5, like a quantity typed with a point.
        Assert.Equal("2.5", Db("SELECT QuantityReceived FROM LineItem WHERE ItemNumber = @p0 AND LineItemID < 0", item))
        ' The catalogue entry is removed after the check.
        Db("DELETE FROM LineItem WHERE ItemNumber = @p0 AND LineItemID < 0 RETURNING 1", item)
    End Sub

    ''' <summary>Approvals of a new order of page (reached with its tab button) added, decided and deleted.</summary>
    Private Shared Sub ApprovalsJob(page As String, tab As String)
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-A" & Stamp(), page)
        ' The tab button differs by page. Both lead to the approvals page derived from the order
        ' page.
        Dim html = s.PostBack(page, Nothing, tab)
        ' The path's leading slash is removed, so A can be posted to like the other page names.
        Dim A = s.Url.AbsolutePath.TrimStart("/"c)
        Assert.Equal(page.Replace(".aspx", "Approvals.aspx"), A)
        ' The mistake: no description.
        html = s.PostBack(A, F("Comments", "", "IndividualApproverRadioButton", "on", "ApproverName", Agent, "ApprovalStatus", "Pending Approval"), "SaveApproval")
        Assert.Equal("Please enter the Approval Description.", Message(html))
        html = s.PostBack(A, F("Comments", "Please approve", "IndividualApproverRadioButton", "on", "ApproverName", Agent, "ApprovalStatus", "Pending Approval"), "SaveApproval")
        Dim approvalId = CInt(Db("SELECT max(ApprovalID) FROM Approval WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0", id))
        ' The individual radio button is stored as type Individual, with the agent as approver.
        Assert.Equal("Individual|" & Agent & "|Pending Approval", Db("SELECT concat_ws('|', ApprovalType, ApproverName, Status) FROM Approval WHERE ApprovalID = @p0", approvalId))
        ' The order's own approval status follows its approval.
        Assert.Equal("Pending Approval", Db("SELECT ApprovalStatus FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' Clear comes back to the page.
        Assert.Contains(">" & approvalId & "<", s.PostBack(A, Nothing, "ClearApproval"))
        ' Clear must return the approvals page with status OK, and its grid must show the
        ' approval's ID.
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        ' Opened from the grid and decided by its approver.
        html = s.GetPage(A)
        ' Opening the grid link loads the approval, and its ID shows in the DBID field.
        html = s.PostBack(A, Nothing, Nothing, WebSession.LinkTarget(html, approvalId.ToString()))
        Assert.Equal(approvalId.ToString(), Field(html, "DBID"))
        ' Changing the status list alone must not raise any message.
        html = s.PostBack(A, F("ApprovalStatus", "Approved"), Nothing, "ApprovalStatus")
        Assert.Equal("", Message(html))
        html = s.PostBack(A, F("ApprovalStatus", "Approved"), "SaveApproval")
        ' Saving the decision records it and records the agent as the one who decided.
        Assert.Equal("Approved|" & Agent, Db("SELECT concat_ws('|', Status, DecidedBy) FROM Approval WHERE ApprovalID = @p0", approvalId))
        Assert.Equal("Approved", Db("SELECT ApprovalStatus FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' Deleted after Yes, kept after No.
        s.PostBack(A, Nothing, "DeleteApproval")
        ' No after Delete returns to the page with the approval still listed.
        Assert.Contains(">" & approvalId & "<", s.PostBack(A, Nothing, "No"))
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        html = s.PostBack(A, Nothing, "DeleteApproval")
        ' After Delete the Yes button must be enabled, and Yes then removes the row.
        Assert.DoesNotContain("disabled", Regex.Match(html, "<input[^>]*name=""Yes""[^>]*>").Value)
        html = s.PostBack(A, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Approval WHERE ApprovalID = @p0", approvalId))
    End Sub

    <Fact> Public Sub ApprovalsAddedDecidedAndDeleted()
        ApprovalsJob("PurchaseOrder.aspx", "Approvals")
    End Sub

    <Fact> Public Sub ServiceRequestOrderApprovalsAddedDecidedAndDeleted()
        ' On the service-request order page, the button named Associations is the one that leads
        ' to its approvals.
        ApprovalsJob("ServiceRequestPurchaseOrder.aspx", "Associations")
    End Sub

    Private Shared Function Links(html As String, grid As String) As List(Of String())
        ' Returns each postback link of the named grid as a pair of control target and trimmed
        ' link text. The apostrophes are matched in their encoded form. The grid prefix goes into
        ' the pattern unescaped and is case-sensitive, so callers use each grid's own spelling,
        ' Datagrid2 and DataGrid1.
        Return Regex.Matches(html, "__doPostBack\(&#39;(" & grid & "[^&]+)&#39;,&#39;&#39;\)""[^>]*>\s*([^<]*)<").Cast(Of Match)().Select(Function(m) {m.Groups(1).Value, m.Groups(2).Value.Trim()}).ToList()
    End Function

    <Fact> Public Sub AssociationAddedOpenedAndDeleted()
        Dim s = Login()
        Dim tag = Stamp()
        Dim other = CreateOrder(s, "PO-X" & tag)
        ' The order created last stays open in the session, so the association is made from id to
        ' other.
        Dim id = CreateOrder(s, "PO-Y" & tag)
        Assert.NotEqual(other, id)
        Dim A = "PurchaseOrderAssociations.aspx"
        ' On this page the Associations button leads to the associations page.
        Dim html = s.PostBack("PurchaseOrder.aspx", Nothing, "Associations")
        Assert.EndsWith(A, s.Url.AbsolutePath)
        html = s.PostBack(A, F("EAModule", "PurchaseOrder"), Nothing, "EAModule")
        ' The criterion limits the search grid to the other order. The link whose text is that
        ' order's ID selects it, and its ID shows in EAModuleID.
        html = s.PostBack(A, F("EAModule", "PurchaseOrder", "SearchCriteria", "PurchaseOrderID = " & other), "Search")
        html = s.PostBack(A, Nothing, Nothing, Links(html, "Datagrid2").First(Function(l) l(1) = other.ToString())(0))
        Assert.Equal(other.ToString(), Field(html, "EAModuleID"))
        ' The mistake: no association type.
        html = s.PostBack(A, F("AssociationType", "", "Status", "Valid"), "AddAssociation")
        Assert.StartsWith("Please select the Association", Message(html))
        ' An empty association type is refused. With Caused By, the association is stored from id
        ' to other.
        html = s.PostBack(A, F("AssociationType", "Caused By", "Status", "Valid"), "AddAssociation")
        Dim associationId = CInt(Db("SELECT max(AssociationID) FROM Association WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0 AND AssociatedEAModule = 'PurchaseOrder' AND AssociatedEAModuleID = @p1", id, other))
        ' Opened: the associated order.
        html = s.GetPage(A)
        ' The link whose text is PurchaseOrder opens the associated order itself. From here on,
        ' the session's open order is the other one.
        html = s.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "PurchaseOrder")(0))
        Assert.EndsWith("PurchaseOrder.aspx", s.Url.AbsolutePath)
        Assert.Equal("PO-X" & tag, Field(html, "PurchaseOrderNumber"))
        ' Seen from the associated order too, and deleted there after Yes.
        html = s.PostBack("PurchaseOrder.aspx", Nothing, "Associations")
        ' The same association is listed from the other order's side. Its Modify link loads it for
        ' deletion.
        html = s.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "Modify")(0))
        Assert.Equal(associationId.ToString(), Field(html, "AssociationDBID"))
        html = s.PostBack(A, Nothing, "DeleteAssociation")
        html = s.PostBack(A, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE AssociationID = @p0", associationId))
    End Sub

    <Fact> Public Sub SavedCriterionDeletedAfterYesLeavesDeleteReadyForTheNext()
        Dim s = Login()
        Dim tag = Stamp()
        CreateOrder(s, "PO-C" & tag)
        Dim A = "PurchaseOrderAssociations.aspx"
        ' The criterion text carries the run's tag, so it names only this run's saved row.
        Dim crit = "PurchaseOrderID = " & tag
        Dim html = s.PostBack("PurchaseOrder.aspx", Nothing, "Associations")
        html = s.PostBack(A, F("EAModule", "PurchaseOrder"), Nothing, "EAModule")
        html = s.PostBack(A, F("EAModule", "PurchaseOrder", "SearchCriteria", crit), "SaveCriteria")
        ' The saved criterion is chosen in the list by its text, then deleted with a Delete
        ' followed by a Yes.
        html = s.PostBack(A, F("PreSavedCriteria", OptionValue(html, "PreSavedCriteria", crit)), "DeletePreSavedCriteria")
        html = s.PostBack(A, Nothing, "DeleteCriteriaYes")
        Assert.Equal("0", Db("SELECT count(*) FROM SearchCriteria WHERE Criteria = @p0", crit))
        ' After the deletion the Delete button must be back to its caption and enabled, and the
        ' Yes button disabled.
        Dim button = Regex.Match(html, "<input\b[^>]*\bname=""DeletePreSavedCriteria""[^>]*>").Value
        Assert.Contains("value=""Delete Criteria""", button)
        Assert.DoesNotContain("disabled", button)
        Assert.Contains("disabled", Regex.Match(html, "<input\b[^>]*\bname=""DeleteCriteriaYes""[^>]*>").Value)
    End Sub

    Private Shared Function PostFile(s As WebSession, page As String, html As String, button As String, fileName As String, content As String) As String
        ' Posts a multipart form straight through the session's client, because
        ' WebSession.PostBack is not used for file uploads here. The returned html is read
        ' straight from the response.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Dim form = WebSession.FormValues(html)
        ' Empties the event fields and adds the button, with its own name as its value, so the
        ' post reads as a click on that button.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        Using body As New Net.Http.MultipartFormDataContent()
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            ' A Nothing content sends an empty body with an empty file name, which is how no
            ' chosen file is posted.
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(If(content, "")))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            ' The part name and file name are wrapped in quotes for the Content-Disposition
            ' header.
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """FileInput""", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' The calls block on Result, so the helper returns only once the whole response has
            ' been read.
            Return client.PostAsync(page, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    ''' <summary>A file attached to a new order of page, shown, saved to disk and deleted.</summary>
    Private Shared Sub AttachmentsJob(page As String)
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-T" & Stamp(), page)
        ' On the order page the Whiteboard button leads to its attachments page.
        Dim html = s.PostBack(page, Nothing, "Whiteboard")
        Dim A = s.Url.AbsolutePath.TrimStart("/"c)
        Assert.Equal(page.Replace(".aspx", "Attachments.aspx"), A)
        Dim name = "quote" & Stamp() & ".txt"
        ' The mistake: no file chosen.
        html = PostFile(s, A, html, "AddAttachment", name, Nothing)
        Assert.Equal("Please select a file to attach by clicking the Browse button.", Message(html))
        ' The file is listed and recorded as one attachment of this order.
        html = PostFile(s, A, s.GetPage(A), "AddAttachment", name, "ten reams")
        Assert.Contains(">" & name & "<", html)
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0", id))
        html = s.GetPage(A)
        html = s.PostBack(A, F("AttachmentList", name), "ShowAttachment")
        ' Show opens the file from a folder named by module and order ID, for example
        ' /Attachments/PurchaseOrder42/ for order 42.
        Assert.Contains("window.open('/Attachments/PurchaseOrder" & id & "/" & name & "')", html)
        ' Saving to disk returns the file's own text as the response and writes one audit row for
        ' the action.
        html = s.PostBack(A, F("AttachmentList", name), "SaveToDisk")
        Assert.Equal("ten reams", html)
        Assert.Equal("1", Db("SELECT count(*) FROM Audit WHERE EAModule = 'PurchaseOrder' AND ID = @p0 AND Action = 'Save Attachment to Disk'", id))
        s.GetPage(A)
        s.PostBack(A, F("AttachmentList", name), "DeleteAttachment")
        ' A Delete followed by a Yes removes the file from the list and from the table.
        html = s.PostBack(A, F("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(">" & name & "<", html)
        Assert.Equal("0", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0", id))
    End Sub

    <Fact> Public Sub FileAttachedShownSavedToDiskAndDeleted()
        AttachmentsJob("PurchaseOrder.aspx")
    End Sub

    <Fact> Public Sub ServiceRequestOrderFileAttachedShownSavedToDiskAndDeleted()
        AttachmentsJob("ServiceRequestPurchaseOrder.aspx")
    End Sub

    ''' <summary>
    ''' BIZ_MAIL overrides the default mail folder. Messages are read from its "new" subfolder.
    ''' </summary>
    Private Shared ReadOnly MailDir As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BIZ_MAIL"), "/work/main/var/mail"), "new")

    ''' <summary>The mail to the supplier of order number that reached the loopback SMTP server, or "".</summary>
    Private Shared Function MailFor(number As String) As String
        ' Polls up to 20 times with a 250 ms pause each time, about five seconds in all, since the
        ' mail may arrive after the request returns. If no message is found, the result is "".
        For attempt = 1 To 20
            If IO.Directory.Exists(MailDir) Then
                For Each mailFile In IO.Directory.GetFiles(MailDir)
                    Dim mailText = IO.File.ReadAllText(mailFile)
                    ' The subject must be followed by a line break, so order PO-M12 does not match
                    ' a mail for PO-M123.
                    If mailText.Contains("Subject: Purchase Order #" & number & vbCr) OrElse mailText.Contains("Subject: Purchase Order #" & number & vbLf) Then Return mailText
                Next
            End If
            Threading.Thread.Sleep(250)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Posts the page's form plus the given fields as a plain form, and returns the raw response.
    ''' This lets the callers check content types of PDF and Word replies, which are not html.
    ''' </summary>
    Private Shared Function PostRaw(s As WebSession, page As String, html As String, fields As Dictionary(Of String, String)) As Net.Http.HttpResponseMessage
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Dim form = WebSession.FormValues(html)
        ' The event fields are emptied, so only the posted button field decides what the page
        ' does.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = ""
        For Each kv In fields : form(kv.Key) = kv.Value : Next
        Return client.PostAsync(page, New Net.Http.FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>A new order of page previewed, paged, exported, printed and e-mailed to its supplier with the PDF.</summary>
    Private Shared Sub PreviewPrintMailJob(page As String)
        Dim s = Login()
        Dim number = "PO-M" & Stamp()
        ' The new order stays open in the session, which the following GetPage of the order page
        ' relies on.
        Dim id = CreateOrder(s, number, page)
        ' Printed from the order page.
        Dim html = s.GetPage(page)
        ' Printing from the order page replies with a PDF document.
        Dim r = PostRaw(s, page, html, F("PrintPurchaseOrder", "Print"))
        Assert.Equal("application/pdf", r.Content.Headers.ContentType.MediaType)
        Assert.StartsWith("%PDF", r.Content.ReadAsStringAsync().Result)
        ' Previewed and paged.
        Dim V = "PurchaseOrderPreview.aspx"
        ' The preview must land on the preview page and show the report's order field.
        html = s.PostBack(page, Nothing, "PreviewPurchaseOrderButton")
        Assert.EndsWith(V, s.Url.AbsolutePath)
        Assert.Contains("ReportPurchaseOrderID", html)
        ' Next and Previous move between report pages, and each response shows the current page
        ' number.
        html = s.PostBack(V, Nothing, "ShowNextPage")
        Assert.Contains(">Page 2<", html)
        html = s.PostBack(V, Nothing, "ShowPreviousPage")
        Assert.Contains(">Page 1<", html)
        ' Exported as PDF and as a Word document.
        r = PostRaw(s, V, html, F("PrintReport", "Print Report", "ExportToApplication", "Adobe Acrobat (v5+)"))
        Assert.Equal("application/pdf", r.Content.Headers.ContentType.MediaType)
        html = s.GetPage(V)
        r = PostRaw(s, V, html, F("PrintReport", "Print Report", "ExportToApplication", "Microsoft Word"))
        Assert.Equal("application/msword", r.Content.Headers.ContentType.MediaType)
        Assert.Contains("ReportPurchaseOrderID = " & id, r.Content.ReadAsStringAsync().Result)
        ' E-mailed to the supplier from the preview, after the mistake of an empty To address.
        html = s.GetPage(V)
        ' From here on the Referer is set to the page each click comes from, and then to the mail
        ' form itself for its sends.
        SetReferer(s, V)
        html = s.PostBack(V, Nothing, "EMailSupplierButton")
        Assert.EndsWith("EMailSupplier.aspx", s.Url.AbsolutePath)
        ' The mail form is filled with the supplier contact's address and a subject built from the
        ' order number.
        Assert.Equal("sup@i12.test", Field(html, "EMailAddress"))
        Assert.Equal("Purchase Order #" & number, Field(html, "Subject"))
        SetReferer(s, "EMailSupplier.aspx")
        ' An empty To address is refused before anything is sent.
        html = s.PostBack("EMailSupplier.aspx", F("EMailAddress", ""), "SendFeedback")
        Assert.Equal("Please enter the To E-Mail Address.", Message(html))
        html = s.PostBack("EMailSupplier.aspx", F("EMailAddress", "sup@i12.test"), "SendFeedback")
        ' The delivered mail goes to the supplier and carries the order as PurchaseOrder{id}.pdf.
        ' The same file is also stored as one of the order's attachments.
        Dim mail = MailFor(number)
        Assert.Contains("To: <sup@i12.test>", mail)
        Assert.Contains("Content-Type: application/pdf; name=""PurchaseOrder" & id & ".pdf""", mail)
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0 AND FileName LIKE @p1", id, "%PurchaseOrder" & id & ".pdf"))
        ' The order page's own E-Mail Supplier button leads to the same form.
        SetReferer(s, page)
        ' Reloaded with the order page as Referer before the order page's own mail button is
        ' pressed.
        html = s.GetPage(page)
        html = s.PostBack(page, Nothing, "EMailSupplierButton")
        Assert.EndsWith("EMailSupplier.aspx", s.Url.AbsolutePath)
        Assert.Equal("sup@i12.test", Field(html, "EMailAddress"))
    End Sub

    <Fact> Public Sub OrderPreviewedPagedExportedPrintedAndEMailedToTheSupplier()
        PreviewPrintMailJob("PurchaseOrder.aspx")
    End Sub

    <Fact> Public Sub ServiceRequestOrderPreviewedPagedExportedPrintedAndEMailed()
        PreviewPrintMailJob("ServiceRequestPurchaseOrder.aspx")
    End Sub

    ' A French user's preview still counts the order's lines and approvals.
    <Fact> Public Sub PreviewInFrenchCountsTheOrdersLinesAndApprovals()
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-FR" & Stamp())
        ' Two lines and one approval are inserted directly, so the preview has to count them.
        Db("INSERT INTO LineItem (PurchaseOrderID, EAModule, ItemNumber) VALUES (@p0, 'PurchaseOrder', 'L1'), (@p0, 'PurchaseOrder', 'L2') RETURNING 1", id)
        Db("INSERT INTO Approval (EAModule, EAModuleID, Status) VALUES ('PurchaseOrder', @p0, 'Pending Approval') RETURNING 1", id)
        ' Switches this agent's language to French through the agent console. The next Login puts
        ' it back to English.
        s.PostBack("AgentConsole.aspx", F("Language", "Français"), Nothing, "Language$1")
        s.GetPage("PurchaseOrder.aspx")
        Dim html = s.PostBack("PurchaseOrder.aspx", Nothing, "PreviewPurchaseOrderButton")
        Assert.EndsWith("PurchaseOrderPreview.aspx", s.Url.AbsolutePath)
        ' The two preview buttons show the counts in French: 2 lines and 1 approval.
        Assert.Equal("2 Lignes|1 Approbation", Field(html, "Button1") & "|" & Field(html, "Approvals"))
    End Sub

    ' Job: the Preview button of the service-request order's line items shows that order.
    <Fact> Public Sub ServiceRequestOrderPreviewShowsTheOpenOrder()
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-V" & Stamp(), "ServiceRequestPurchaseOrder.aspx")
        ' The line-item page is opened directly, while the order just created is still open in the
        ' session.
        s.GetPage("ServiceRequestPurchaseOrderLineItems.aspx")
        Dim html = s.PostBack("ServiceRequestPurchaseOrderLineItems.aspx", Nothing, "PreviewPurchaseOrderButton")
        Assert.EndsWith("/ServiceRequestPurchaseOrderPreview.aspx", s.Url.AbsolutePath)
        ' The preview's table shows this order's ID beside ReportPurchaseOrderID.
        Assert.Contains("<td>ReportPurchaseOrderID</td><td>" & id & "</td>", html)
    End Sub

    ' ---- Rules the jobs rest on ----

    <Fact> Public Sub Rule_OrderNeedsANumberAndAWholeRequisitionID()
        Dim s = Login()
        Dim P = "PurchaseOrder.aspx"
        s.GetPage(P)
        ' An empty order number is refused.
        Dim html = s.PostBack(P, F("PurchaseOrderNumber", "", "POSummary", "No number"), "SavePurchaseOrder")
        Assert.Equal("Please enter the Purchase Order Number.", Message(html))
        ' A RequisitionID of "12a" is refused as not an integer.
        html = s.PostBack(P, F("PurchaseOrderNumber", "PO-R" & Stamp(), "RequisitionID", "12a"), "SavePurchaseOrder")
        Assert.Equal("The RequisitionID must be an integer.", Message(html))
        ' Neither attempt stored an order.
        Assert.Equal("0", Db("SELECT count(*) FROM PurchaseOrder WHERE Summary = 'No number'"))
    End Sub

    <Fact> Public Sub Rule_DeletingAnOrderRemovesItsLinesAssociationsAndAttachments()
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-D" & Stamp())
        ' The association points at the order from another module. The delete must remove it too,
        ' along with the attachment and line inserted next.
        Db("INSERT INTO Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID, Status) VALUES ('Incident', 1, 'PurchaseOrder', @p0, 'Valid') RETURNING 1", id)
        Db("INSERT INTO Attachments (EAModule, EAModuleID, FileName) VALUES ('PurchaseOrder', @p0, 'x.txt') RETURNING 1", id)
        Db("INSERT INTO LineItem (PurchaseOrderID, EAModule, ItemNumber) VALUES (@p0, 'PurchaseOrder', 'D1') RETURNING 1", id)
        s.GetPage("PurchaseOrder.aspx")
        ' Delete followed by No keeps the order.
        s.PostBack("PurchaseOrder.aspx", Nothing, "DeletePurchaseOrder")
        ' No keeps the order.
        s.PostBack("PurchaseOrder.aspx", Nothing, "No")
        Assert.Equal("1", Db("SELECT count(*) FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        s.PostBack("PurchaseOrder.aspx", Nothing, "DeletePurchaseOrder")
        s.PostBack("PurchaseOrder.aspx", Nothing, "Yes")
        ' One query joins the four counts. The order, associations, attachments and lines must all
        ' be zero.
        Assert.Equal("0|0|0|0", Db("SELECT concat_ws('|', (SELECT count(*) FROM PurchaseOrder WHERE PurchaseOrderID = @p0), (SELECT count(*) FROM Association WHERE AssociatedEAModule = 'PurchaseOrder' AND AssociatedEAModuleID = @p0), (SELECT count(*) FROM Attachments WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0), (SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p0))", id))
    End Sub

    <Fact> Public Sub Rule_AnOrderIsNotAssociatedWithItself()
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-I" & Stamp())
        Dim A = "PurchaseOrderAssociations.aspx"
        Dim html = s.PostBack("PurchaseOrder.aspx", Nothing, "Associations")
        html = s.PostBack(A, F("EAModule", "PurchaseOrder"), Nothing, "EAModule")
        html = s.PostBack(A, F("EAModule", "PurchaseOrder", "SearchCriteria", "PurchaseOrderID = " & id), "Search")
        ' The search result picks the open order itself as the item to associate.
        html = s.PostBack(A, Nothing, Nothing, Links(html, "Datagrid2").First(Function(l) l(1) = id.ToString())(0))
        ' Associating the order with itself is refused with this message, and no association is
        ' stored.
        html = s.PostBack(A, F("AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        Assert.Equal("You cannot Associate a PurchaseOrder to itself. Please select another Item to Associate.", Message(html))
        Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0", id))
    End Sub

    <Fact> Public Sub Rule_OneRejectedApprovalRejectsTheOrder()
        Dim s = Login()
        Dim id = CreateOrder(s, "PO-J" & Stamp())
        Dim A = "PurchaseOrderApprovals.aspx"
        s.PostBack("PurchaseOrder.aspx", Nothing, "Approvals")
        ' The approval is saved already Approved, which makes the order Approved.
        s.PostBack(A, F("Comments", "First", "IndividualApproverRadioButton", "on", "ApproverName", Agent, "ApprovalStatus", "Approved"), "SaveApproval")
        Assert.Equal("Approved", Db("SELECT ApprovalStatus FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
        ' Clear starts a new approval instead of changing the first one.
        s.PostBack(A, Nothing, "ClearApproval")
        s.PostBack(A, F("Comments", "Second", "IndividualApproverRadioButton", "on", "ApproverName", Agent, "ApprovalStatus", "Rejected"), "SaveApproval")
        Assert.Equal("2", Db("SELECT count(*) FROM Approval WHERE EAModule = 'PurchaseOrder' AND EAModuleID = @p0", id))
        ' With one approval Approved and one Rejected, the order is Rejected.
        Assert.Equal("Rejected", Db("SELECT ApprovalStatus FROM PurchaseOrder WHERE PurchaseOrderID = @p0", id))
    End Sub

    <Fact> Public Sub Rule_TheCatalogueViewShowsOnlyTheSuppliersItems()
        Dim s = Login()
        Dim tag = Stamp()
        ' Inserts a catalogue entry of the other company with a negative ID built from the tag's
        ' last six digits. For example, tag 1234567890 gives 567890 and ID -900567890. The "0"
        ' prefix keeps both items on the grid's first page.
        Db("INSERT INTO LineItem (LineItemID, CompanyName, ItemNumber, Status, ItemCost) VALUES (-900000000 - @p0, 'I12 Ship Co', @p1, 'Catalogue', 1) RETURNING 1", CInt(tag.Substring(tag.Length - 6)), "0OTHER" & tag)
        Dim id = CreateOrder(s, "PO-C" & tag)
        Dim L = "PurchaseOrderLineItems.aspx"
        s.PostBack("PurchaseOrder.aspx", Nothing, "Schedule")
        ' Added from the line-item page, the entry belongs to the open order's supplier.
        Dim html = s.PostBack(L, F("ItemNumber", "0MINE" & tag, "PartNumber", "M", "Status", "Catalogue", "ItemCost", "1", "Description", "Mine"), "AddToCatalogue")
        html = s.PostBack(L, Nothing, "ShowItemCatalogue")
        Assert.Contains("0MINE" & tag, html)
        ' The catalogue view shows the supplier's own entry and not the other company's.
        Assert.DoesNotContain("0OTHER" & tag, html)
        ' Both catalogue entries of this run are removed.
        Db("DELETE FROM LineItem WHERE ItemNumber IN (@p0, @p1) AND LineItemID < 0 RETURNING 1", "0MINE" & tag, "0OTHER" & tag)
    End Sub

End Class
