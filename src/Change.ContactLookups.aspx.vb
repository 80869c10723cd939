' Fills the Change page's contact, location, product and asset controls when a contact is picked
' in ContactID. The handler looks the contact up through a late-bound EasyAccess.biz COM object
' and copies its non-null fields into text boxes. It then rebuilds the Company, BusinessUnit,
' Site, Organization and Department lists as a cascade: each list starts with the contact's own
' value and a blank, and the selected first item chooses the filter for the next level's query.
' Every COM call passes the session's LoginType, LoginID and SessionID, and on the normal path
' each returned ADODB recordset is closed once read.
Imports System.Web.UI.Page
Imports System.Web.Mail
Imports System.Math
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient

Partial Public Class Change
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on the ContactID postback and looks the contact up by the selected item's text, not its
    ''' value. Errors are trapped only when Session("Tracing") is the string "False". In that case
    ''' any failure jumps to MyErrorHandler, which leaves the controls filled up to that point and
    ''' skips the remaining Close calls. With any other value, errors propagate to the page.
    ''' </summary>
    Private Sub ContactID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        'This should be done on load if the contact is passed in the query string parameters.
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler
        'Before anything else, make sure the user is logged in.
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect with one argument ends the current response, so nothing below runs
            ' for a session without a LoggedIn value.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim ContactName As String
        ' Both are late-bound, so the EasyAccess.biz method names, arguments and return types are
        ' only resolved at run time.
        Dim EAObject, EAObject2 As Object
        'Retrieve the information for the contact.
        Dim DataResultsSet, DataResultsSet2 As New ADODB.Recordset
        ' Single quotes are doubled, the same escaping the handler applies to every value it puts
        ' inside quoted literals in its filter strings; O'Neil is sent as O''Neil.
        ContactName = Replace(ContactID.SelectedItem.Text, "'", "''")

        EAObject = CreateObject("EasyAccess.biz")
        DataResultsSet = EAObject.getContact(ContactName, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'This is here in case they get an unknown ID from the URL.
        If DataResultsSet.EOF = True Then
            ' An empty result, such as an ID from the URL that matches no contact, leaves every
            ' control as it was; the recordset is closed before leaving.
            DataResultsSet.Close()
            Exit Sub
        End If

        'This section retreives information for the contact and 
        'displays it.
        DataResultsSet.MoveFirst()
        ' A text field is overwritten only when its column is non-null, so a null column keeps
        ' whatever the control held from the previous contact.
        If Not IsDBNull(DataResultsSet.Fields("FirstName").Value) Then
            FirstName.Text = DataResultsSet.Fields("FirstName").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("LastName").Value) Then
            LastName.Text = DataResultsSet.Fields("LastName").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("BusinessUnitName").Value) Then
            ' These four lists get the text of item 0 replaced, with a placeholder added first
            ' when the list is empty so index 0 exists. All four are cleared and rebuilt further
            ' down, so these values stand only until then, or if a trapped error stops the handler
            ' first.
            If BusinessUnit.Items.Count < 1 Then BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = DataResultsSet.Fields("BusinessUnitName").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("SiteName").Value) Then
            If SiteDropDown.Items.Count < 1 Then SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = DataResultsSet.Fields("SiteName").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("OrganizationName").Value) Then
            If Organization.Items.Count < 1 Then Organization.Items.Add(" ")
            Organization.Items(0).Text = DataResultsSet.Fields("OrganizationName").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("DepartmentName").Value) Then
            If Department.Items.Count < 1 Then Department.Items.Add(" ")
            Department.Items(0).Text = DataResultsSet.Fields("DepartmentName").Value
        End If

        ' The Product list is rebuilt only when the contact has a company: the previously selected
        ' product text first, then a blank, then the products found below.
        If Not IsDBNull(DataResultsSet.Fields("CompanyName").Value) Then
            Dim PreviousProduct As String
            ' The selected text is read before Clear, because clearing the items removes the
            ' selection.
            If Not IsNothing(Product.SelectedItem) Then PreviousProduct = Product.SelectedItem.Text
            Product.Items.Clear()
            Product.Items.Add(PreviousProduct)
            Product.Items.Add(" ")

            Dim LastItem As String
            LastItem = ""
            ' CompanyDropDownList has not been rebuilt yet, so products are filtered by the
            ' company selected before this lookup, not by the contact's own company.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                EAObject2 = CreateObject("EasyAccess.biz")
                ' Keeps Change-module or module-less categorizations whose Company is the selected
                ' company, empty, null, or a group that the logged-in agent belongs to through
                ' GroupMembers; the Group by Product clause travels inside the filter text, and
                ' rows are sorted by Product ascending.
                DataResultsSet2 = EAObject2.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not DataResultsSet2.EOF Then DataResultsSet2.MoveFirst()
                Do While Not DataResultsSet2.EOF
                    ' LastItem holds the previous row's product, and a product is added only when
                    ' it differs; with the ascending sort, equal names are adjacent, so rows A, A,
                    ' B add A then B.
                    If Not IsDBNull(DataResultsSet2.Fields("Product").Value) Then
                        'This is only because the new DB does NOT filter out things by GroupID and I have not figured out why.
                        If LastItem <> DataResultsSet2.Fields("Product").Value Then Product.Items.Add(DataResultsSet2.Fields("Product").Value)
                        LastItem = DataResultsSet2.Fields("Product").Value
                    End If
                    DataResultsSet2.MoveNext()
                Loop
                DataResultsSet2.Close()
                EAObject2 = Nothing
            End If

        End If

        If Not IsDBNull(DataResultsSet.Fields("Phone").Value) Then
            Phone.Text = DataResultsSet.Fields("Phone").Value
        End If
        If Not IsDBNull(DataResultsSet.Fields("EMail").Value) Then
            EMail.Text = DataResultsSet.Fields("EMail").Value
        End If

        If Not IsDBNull(DataResultsSet.Fields("StreetAddress").Value) Then
            Address.Text = DataResultsSet.Fields("StreetAddress").Value
        End If

        If Not IsDBNull(DataResultsSet.Fields("City").Value) Then
            City.Text = DataResultsSet.Fields("City").Value
        End If

        If Not IsDBNull(DataResultsSet.Fields("StateProv").Value) Then
            ' State is not rebuilt later, so the contact's state replaces the text of whatever
            ' item sits at index 0 and the other items stay in place.
            If State.Items.Count < 1 Then State.Items.Add(" ")
            State.Items(0).Text = DataResultsSet.Fields("StateProv").Value
        End If

        If Not IsDBNull(DataResultsSet.Fields("PCode").Value) Then
            Zip.Text = DataResultsSet.Fields("PCode").Value
        End If

        ' The contact's company is added first, so in the freshly cleared DropDownList it is the
        ' item reported as selected; a contact with no company leaves the blank entry first
        ' instead. Every later level reads CompanyDropDownList.SelectedItem, so this order drives
        ' the whole cascade.
        CompanyDropDownList.Items.Clear()
        If Not IsDBNull(DataResultsSet.Fields("CompanyName").Value) Then CompanyDropDownList.Items.Add(New ListItem(DataResultsSet.Fields("CompanyName").Value, DataResultsSet.Fields("CompanyName").Value))
        CompanyDropDownList.Items.Add(New ListItem("", ""))
        EAObject2 = CreateObject("EasyAccess.biz")
        ' All companies follow the first two entries under the filter 1=1, so the contact's
        ' company is listed twice.
        DataResultsSet2 = EAObject2.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not DataResultsSet2.EOF Then
            Do While Not DataResultsSet2.EOF
                CompanyDropDownList.Items.Add(New ListItem(DataResultsSet2.Fields("CompanyName").Value, DataResultsSet2.Fields("CompanyName").Value))
                DataResultsSet2.MoveNext()
            Loop
        End If
        DataResultsSet2.Close()
        EAObject2 = Nothing

        ' The same pattern applies here: the contact's unit first, and therefore selected, then a
        ' blank, then units from one of the two queries below.
        BusinessUnit.Items.Clear()
        If Not IsDBNull(DataResultsSet.Fields("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(DataResultsSet.Fields("BusinessUnitName").Value, DataResultsSet.Fields("BusinessUnitName").Value))
        BusinessUnit.Items.Add(New ListItem("", ""))

        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(DataResultsSet2.Fields("BusinessUnitName").Value, DataResultsSet2.Fields("BusinessUnitName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        ' A blank company lists units with CompanyID 0 or null. SelectedItem cannot be Nothing
        ' here, because the list always holds at least the blank entry added above.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(DataResultsSet2.Fields("BusinessUnitName").Value, DataResultsSet2.Fields("BusinessUnitName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        ' Sites can come from more than one query. Example: a contact with company Acme, no
        ' business unit and site North has a blank first BusinessUnit item, so the unit query is
        ' skipped. The company query then adds Acme's sites that have no unit, and the unattached
        ' query is skipped because the company is not blank.
        SiteDropDown.Items.Clear()
        If Not IsDBNull(DataResultsSet.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(DataResultsSet.Fields("SiteName").Value, DataResultsSet.Fields("SiteName").Value))
        SiteDropDown.Items.Add(New ListItem("", ""))

        If Not IsNothing(BusinessUnit.SelectedItem) AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("SiteName").Value) And Not IsDBNull(DataResultsSet2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(DataResultsSet2.Fields("SiteName").Value, DataResultsSet2.Fields("SiteName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(DataResultsSet2.Fields("SiteName").Value, DataResultsSet2.Fields("SiteName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        ' Unattached sites are listed only when both company and unit are blank. The
        ' non-short-circuit And evaluates every operand, which holds up because each list always
        ' contains its blank item.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(DataResultsSet2.Fields("SiteName").Value, DataResultsSet2.Fields("SiteName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        ' Organization and Department repeat the pattern one level down: the parent's selected
        ' text filters by name, and records tied to no higher level are listed only when every
        ' higher level is blank.
        Organization.Items.Clear()
        If Not IsDBNull(DataResultsSet.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(DataResultsSet.Fields("OrganizationName").Value, DataResultsSet.Fields("OrganizationName").Value))
        Organization.Items.Add(New ListItem("", ""))

        ' In the Acme example, site North is selected, so North's organizations are added and the
        ' unattached query below is skipped.
        If Not IsNothing(SiteDropDown.SelectedItem) AndAlso Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(SiteDropDown.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(DataResultsSet2.Fields("OrganizationName").Value, DataResultsSet2.Fields("OrganizationName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(DataResultsSet2.Fields("OrganizationName").Value, DataResultsSet2.Fields("OrganizationName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        Department.Items.Clear()
        If Not IsDBNull(DataResultsSet.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(DataResultsSet.Fields("DepartmentName").Value, DataResultsSet.Fields("DepartmentName").Value))
        Department.Items.Add(New ListItem("", ""))

        ' The filter uses whichever organization the rebuild left selected, which is the contact's
        ' organization or the blank entry.
        If Not IsNothing(Organization.SelectedItem) AndAlso Trim(Organization.SelectedItem.Text) <> "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(DataResultsSet2.Fields("DepartmentName").Value, DataResultsSet2.Fields("DepartmentName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
            EAObject2 = CreateObject("EasyAccess.biz")
            DataResultsSet2 = EAObject2.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not DataResultsSet2.EOF Then
                Do While Not DataResultsSet2.EOF
                    If Not IsDBNull(DataResultsSet2.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(DataResultsSet2.Fields("DepartmentName").Value, DataResultsSet2.Fields("DepartmentName").Value))
                    DataResultsSet2.MoveNext()
                Loop
            End If
            DataResultsSet2.Close()
            EAObject2 = Nothing
        End If

        ' The contact recordset stays open through the rebuild because its fields seed the first
        ' item of every list; Department is its last use.
        DataResultsSet.Close()
        EAObject = Nothing

        'Remove existing asset entries
        AssetDropDownList.Items.Clear()

        'Add a blank item as the first item
        AssetDropDownList.Items.Add(" ")

        'Load the associated assets
        EAObject = CreateObject("EasyAccess.biz")
        ' Assets are matched on the contact's displayed text in the Owner column, with quotes
        ' doubled, and only rows with AssetID above zero qualify.
        DataResultsSet = EAObject.getContactAssetList("AssetID > 0 and Owner = '" & Replace(ContactID.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Populate the assets
        If Not DataResultsSet.EOF Then DataResultsSet.MoveFirst()

        Do While Not DataResultsSet.EOF
            ' Null Asset values are skipped; every other row adds one item, with no duplicate
            ' check.
            If Not IsDBNull(DataResultsSet.Fields("Asset").Value) Then

                AssetDropDownList.Items.Add(DataResultsSet.Fields("Asset").Value)

            End If

            DataResultsSet.MoveNext()
        Loop

        DataResultsSet.Close()
        EAObject = Nothing

        ' Page.SetFocus makes Summary the focused control when the page renders in the browser.
        SetFocus(Summary)

' Both the normal path and a trapped error reach this label, and it only exits, so a trapped error
' is dropped without any message to the user.
MyErrorHandler:
        'If an error occurs.

        Exit Sub

    End Sub

End Class
