' Refills dependent fields on a service request page in response to postback events. Choosing a
' group rebuilds the assignee list. Choosing a company fills its address, phone, state and SLA and
' rebuilds the product list. Choosing a contact fills contact details and the asset list, and the
' start button clears the form. Each handler first checks the session login, then queries through
' a late-bound business object created with CreateObject, passing login type, login ID and session
' ID. The company and contact handlers write the same address controls, so whichever runs last
' decides their values.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        ' Errors are trapped only when Tracing is exactly "False"; any other value leaves them
        ' unhandled, so they reach the page.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("LoggedIn") Is Nothing Then
            ' Redirect with one argument ends the response, so a timed-out session never reaches
            ' the query below.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsList As New ADODB.Recordset
        Dim obj As Object = CreateObject("EasyAccess.biz")

        Dim sCurrentValue As String
        ' Doubling apostrophes keeps a group name such as O'Hara inside the SQL literal. Only
        ' agents marked Available are returned, at most 200, ordered by AgentID.
        rsList = obj.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The selected agent is kept.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso Not Trim(AssignedTo.SelectedItem.Text) = "" Then
            ' The current entry is read by Text but later compared with AgentID values, so both
            ' must hold the same identifier.
            sCurrentValue = AssignedTo.SelectedItem.Text
        Else
            sCurrentValue = ""
        End If
        ' The list is rebuilt as the kept agent, then a blank entry, then the available agents.
        ' For example, with kept "A12" and query rows A12 and B7, the list becomes "A12", " ",
        ' "B7".
        AssignedTo.Items.Clear()
        If Not sCurrentValue = "" Then
            AssignedTo.Items.Add(sCurrentValue)
        End If
        AssignedTo.Items.Add(" ")
        If Not rsList.EOF() Then
            Do While Not rsList.EOF()
                ' Skipping the kept agent stops it from being listed twice.
                If rsList.Fields("AgentID").Value <> sCurrentValue Then
                    AssignedTo.Items.Add(rsList.Fields("AgentID").Value)
                End If
                rsList.MoveNext()
            Loop
        End If
        rsList.Close()
        obj = Nothing
' A trapped error jumps here and ends the handler without running any later step.
ErrorExit:
    End Sub

    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sTemp As String
        Dim oRow As DataRow
        Dim rsCompany As New ADODB.Recordset
        Dim obj As Object

        Dim strtemp As String
        Dim oDS As DataSet
        ' The company name is matched by its display text, with apostrophes doubled for the SQL
        ' literal.
        sTemp = Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")
        obj = CreateObject("EasyAccess.biz")
        rsCompany = obj.EAGet("Company", "StreetAddress, City, StateProv, PCode, Phone, SLAName", "CompanyName = '" & sTemp & "'", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An unknown company ends the handler before the product list is touched.
        If rsCompany.EOF Then
            rsCompany.Close()
            obj = Nothing
            Exit Sub
        End If
        ' A null field leaves its control unchanged, so a value from an earlier selection can
        ' remain.
        If Not IsDBNull(rsCompany.Fields("StreetAddress").Value) Then Address.Text = rsCompany.Fields("StreetAddress").Value
        If Not IsDBNull(rsCompany.Fields("City").Value) Then City.Text = rsCompany.Fields("City").Value
        If Not IsDBNull(rsCompany.Fields("StateProv").Value) Then SetListText(State, CStr(rsCompany.Fields("StateProv").Value))
        If Not IsDBNull(rsCompany.Fields("PCode").Value) Then Zip.Text = rsCompany.Fields("PCode").Value
        If Not IsDBNull(rsCompany.Fields("Phone").Value) Then Phone.Text = rsCompany.Fields("Phone").Value
        If Not IsDBNull(rsCompany.Fields("SLAName").Value) Then SetListText(SLA, CStr(rsCompany.Fields("SLAName").Value))
        rsCompany.Close()
        obj = Nothing

        ' This empty DataSet matters when the request type matches none of the three branches
        ' below. Tables.Count is then 0, and the product list keeps only the prior product and the
        ' blank entry.
        oDS = New DataSet
        If Not IsNothing(Product.SelectedItem) Then
            strtemp = Product.SelectedItem.Text
        End If
        Product.Items.Clear()
        ' The previously selected product goes first, followed by a blank entry, so the user's
        ' choice survives the rebuild.
        Product.Items.Add(strtemp)

        Product.Items.Add(" ")
        sTemp = ""
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            obj = CreateObject("BizClass.NET")
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                ' The branches differ only in the EAModule value. Products match when their module
                ' is that value, blank or null, and their company is the selected one, blank or
                ' null, or a group the logged-in agent belongs to.
                oDS = obj.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
                oDS = obj.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
                oDS = obj.EAGet("Categorizations", "Product", "(EAModule = 'Requisition' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If oDS.Tables.Count > 0 Then
            For Each oRow In oDS.Tables(0).Rows
                If IsDBNull(oRow("Product")) Then
                    'dont include what could otherwise be null records
                Else
                    ' sTemp holds the last added product, and rows are sorted ascending, so
                    ' adjacent repeats are skipped. For example, rows Laptop, Laptop, Printer add
                    ' Laptop, Printer. The kept first entry is not compared: with kept Printer,
                    ' the same rows give Printer, " ", Laptop, Printer.
                    If Not sTemp = oRow("Product").ToString() Then
                        Product.Items.Add(oRow("Product").ToString())
                    End If
                    sTemp = oRow("Product").ToString()
                End If
            Next
            End If
            oDS.Dispose()
            obj = Nothing
        End If
ErrorExit:
    End Sub

    Private Sub ContactID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim strResult As String
        Dim obj As Object
        Dim rs As New ADODB.Recordset
        ' The contact is looked up by the item Value, not its displayed text.
        strResult = Replace(ContactID.SelectedItem.Value, "'", "''")
        obj = CreateObject("EasyAccess.biz")
        rs = obj.EAget("Contact", "*", "ContactID = '" & strResult & "'", 99, "ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            rs.Close()
            obj = Nothing
            Exit Sub
        End If
        rs.MoveFirst()
        If Not IsDBNull(rs.Fields("FirstName").Value) Then FirstName.Text = rs.Fields("FirstName").Value
        If Not IsDBNull(rs.Fields("LastName").Value) Then LastName.Text = rs.Fields("LastName").Value
        If Not IsDBNull(rs.Fields("CompanyName").Value) Then
            ' This overwrites the text of the first company item rather than selecting a matching
            ' one, so that item must exist.
            CompanyDropDownList.Items.Item(0).Text = rs.Fields("CompanyName").Value
        End If
        If Not IsDBNull(rs.Fields("Phone").Value) Then Phone.Text = rs.Fields("Phone").Value
        If Not IsDBNull(rs.Fields("EMail").Value) Then EMail.Text = rs.Fields("EMail").Value
        If Not IsDBNull(rs.Fields("StreetAddress").Value) Then Address.Text = rs.Fields("StreetAddress").Value
        If Not IsDBNull(rs.Fields("City").Value) Then City.Text = rs.Fields("City").Value
        If Not IsDBNull(rs.Fields("StateProv").Value) Then
            ' The state list is updated the same way, by renaming its first item.
            State.Items.Item(0).Text = rs.Fields("StateProv").Value
        End If
        If Not IsDBNull(rs.Fields("PCode").Value) Then Zip.Text = rs.Fields("PCode").Value
        If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then BusinessUnit.Text = rs.Fields("BusinessUnitName").Value
        If Not IsDBNull(rs.Fields("SiteName").Value) Then LDAPSite.Text = rs.Fields("SiteName").Value
        If Not IsDBNull(rs.Fields("OrganizationName").Value) Then Organization.Text = rs.Fields("OrganizationName").Value
        If Not IsDBNull(rs.Fields("DepartmentName").Value) Then LDAPDepartment.Text = rs.Fields("DepartmentName").Value

        rs.Close()
        obj = Nothing

        ' The asset list always starts with one blank entry.
        AssetDropDownList.Items.Clear()
        AssetDropDownList.Items.Add(" ")

        obj = CreateObject("EasyAccess.biz")
        ' Assets are found by owner, using the same contact Value with apostrophes doubled.
        rs = obj.getContactAssetList("Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF() Then
            rs.MoveFirst()
        Else
            ' With no assets a second blank entry is added, and the loop below does not run.
            AssetDropDownList.Items.Add(" ")
        End If

        Do While Not rs.EOF()

            ' Null asset names are left out, so the list can be shorter than the number of rows.
            If Not IsDBNull(rs.Fields("Asset").Value) Then
                AssetDropDownList.Items.Add(rs.Fields("Asset").Value)
            End If
            rs.MoveNext()
        Loop

        rs.Close()
        obj = Nothing
ErrorExit:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorExit
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The clearing calls run only after the session check, so a timed-out user is redirected
        ' before anything is cleared.
        Call ClearDirtyData()
        Call ClearIncident()
ErrorExit:
    End Sub

End Class
