' Rebuilds the page's dependent drop-downs whenever the Company selection changes. A blank company
' fills the Business Unit, Site, Organization and Department lists with records tied to no
' company. A named company fills Business Units and Sites for that company and resets Organization
' and Department. Each list is read from a recordset returned by the EasyAccess.biz object's EAGet
' call, using the session's login type, login ID and session ID. The AssignedTo list is then
' rebuilt from the company's contacts and from the agents who are not absent.
Imports ADODB
Imports System.Web.UI.WebControls

Partial Class ProjectItems
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' With Tracing set to "False", any runtime error jumps to EndProcedure and leaves the lists as
    ''' far as they were rebuilt; any other Tracing value lets errors propagate to the page.
    ''' </summary>
    Private Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        'Check for a Session Time out and redirect to the LoginPage
        If Session("Tracing") = "False" Then On Error GoTo EndProcedure

        ' Runs before any list is touched, so a timed-out session is sent to the login page
        ' instead of running queries with empty login values.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Employee is reused for every query below, and each recordset is closed before the
        ' variable is reassigned.
        Dim Employee As New ADODB.Recordset
        Dim AgentArray As DataSet
        Dim DR As DataRow
        ' i tracks the index of the last item added, so item i is the row just appended after the
        ' placeholder at index 0.
        Dim i As Object
        Dim obj As Object
        ' TmpLastChange holds the previous ContactID while the contact list is read and is used to
        ' drop repeated IDs.
        Dim TmpLastChange As String
        Dim TmpTier1 As String
        '---- Convert apostrophes to quotes in fields using "Replace" --

        i = 0
        TmpLastChange = ""
        '---------------------------------------------
        '---  B U S I N E S S   U N I T S
        '---------------------------------------------
        If Not IsNothing(Company.SelectedItem) Then
            ' A company entry whose text is only spaces counts as "no company", so every dependent
            ' list switches to unassigned records.
            If Trim(Company.SelectedItem.Text) = "" Then

                ' Each list starts with a " " placeholder whose value is 0, so an empty selection
                ' posts back as ID 0.
                BusinessUnit.Items.Clear()
                BusinessUnit.Items.Add(" ")
                BusinessUnit.Items.Item(0).Text = " "
                BusinessUnit.Items.Item(0).Value = 0
                i = 0
                obj = CreateObject("EasyAccess.biz")
                ' The filter keeps only business units with no company, where CompanyID is 0 or
                ' null. At most 9999 rows are returned, sorted by name.
                Employee = obj.EAGet("BusinessUnit", _
                        "BusinessUnitID, BusinessUnitName", _
                        "CompanyID = 0 or CompanyID Is Null", _
                        9999, _
                        "BusinessUnitName Asc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

                ' An empty recordset leaves only the placeholder in the list.
                If Not Employee.EOF Then
                    Employee.MoveFirst()
                    Do Until Employee.EOF()
                        If Not IsDBNull(Employee.Fields("BusinessUnitName").Value) Then
                            ' i is only advanced for rows that have a name, so a skipped null row
                            ' leaves no gap. For example, rows Alpha, null, Beta land at indexes 1
                            ' and 2.
                            i += 1
                            BusinessUnit.Items.Add(Employee.Fields("BusinessUnitName").Value)
                            BusinessUnit.Items.Item(i).Text = Employee.Fields("BusinessUnitName").Value
                            BusinessUnit.Items.Item(i).Value = Employee.Fields("BusinessUnitID").Value
                        End If
                        Employee.MoveNext()
                    Loop
                End If
                ' The recordset is closed before Employee is reassigned to the Sites query.
                Employee.Close()
                obj = Nothing
                '---- End of Business Units
                '----------------------------------------
                '--- S I T E S
                '----------------------------------------
                SiteDropDown.Items.Clear()
                SiteDropDown.Items.Add(" ")
                SiteDropDown.Items(0).Text = " "
                SiteDropDown.Items(0).Value = 0
                i = 0
                obj = CreateObject("EasyAccess.biz")
                ' Sites shown here must have no business unit and no company, matching the blank
                ' company choice.
                Employee = obj.EAGet("Site", _
                        "SiteID, SiteName", _
                        "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", _
                        9999, _
                        "SiteName Asc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

                If Not Employee.EOF Then
                    Employee.MoveFirst()
                    Do Until Employee.EOF()
                        If Not IsDBNull(Employee.Fields("SiteName").Value) Then
                            i += 1
                            SiteDropDown.Items.Add(Employee.Fields("SiteName").Value)
                            SiteDropDown.Items(i).Text = Employee.Fields("SiteName").Value
                            SiteDropDown.Items(i).Value = Employee.Fields("SiteID").Value
                        End If
                        Employee.MoveNext()
                    Loop
                End If
                Employee.Close()
                obj = Nothing
                '---- End of Sites

                If SiteDropDown.Items.Count < 1 Then
                    SiteDropDown.Items.Add(New ListItem(" ", 0))
                End If

                '----------------------------------------
                '--- O R G A N I Z A T I O N S
                '----------------------------------------
                Organization.Items.Clear()
                Organization.Items.Add(" ")
                Organization.Items(0).Text = " "
                Organization.Items(0).Value = 0
                i = 0
                obj = CreateObject("EasyAccess.biz")
                ' Organizations must be free of site, business unit and company, so only fully
                ' unassigned organizations appear.
                Employee = obj.EAGet("Organization", _
                        "OrganizationID, OrganizationName", _
                        "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", _
                        9999, _
                        "OrganizationName Asc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

                If Not Employee.EOF Then
                    Employee.MoveFirst()
                    Do Until Employee.EOF()
                        If Not IsDBNull(Employee.Fields("OrganizationName").Value) Then
                            i += 1
                            Organization.Items.Add(Employee.Fields("OrganizationName").Value)
                            Organization.Items(i).Text = Employee.Fields("OrganizationName").Value
                            Organization.Items(i).Value = Employee.Fields("OrganizationID").Value
                        End If
                        Employee.MoveNext()
                    Loop
                End If
                Employee.Close()
                obj = Nothing
                '---- End of Organizations

                If Organization.Items.Count < 1 Then
                    Organization.Items.Add(New ListItem(" ", 0))
                End If
                '----------------------------------------
                '--- D E P A R T M E N T S
                '----------------------------------------
                Department.Items.Clear()
                Department.Items.Add(" ")
                Department.Items(0).Text = " "
                Department.Items(0).Value = 0
                i = 0
                obj = CreateObject("EasyAccess.biz")
                ' Departments must be unassigned at all four levels: company, business unit, site
                ' and organization.
                Employee = obj.EAGet("Department", _
                        "DepartmentID, DepartmentName", _
                        "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", _
                        9999, _
                        "DepartmentName Asc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

                If Not Employee.EOF Then
                    Employee.MoveFirst()
                    Do Until Employee.EOF()
                        If Not IsDBNull(Employee.Fields("DepartmentName").Value) Then
                            i += 1
                            Department.Items.Add(Employee.Fields("DepartmentName").Value)
                            Department.Items(i).Text = Employee.Fields("DepartmentName").Value
                            Department.Items(i).Value = Employee.Fields("DepartmentID").Value
                        End If
                        Employee.MoveNext()
                    Loop
                End If
                Employee.Close()
                obj = Nothing
                '---- End of Departments
                If Department.Items.Count < 1 Then
                    Department.Items.Add(New ListItem(" ", 0))
                End If
            End If
        End If
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                ' A company item that has text but an empty value skips this rebuild, so the
                ' dependent lists keep their previous contents.
                If Company.SelectedItem.Value <> "" Then
                    'This is assumming that the company wasn't reset back to being blank.
                    '---------------------------------------------
                    '--- Business Units
                    '---------------------------------------------
                    BusinessUnit.Items.Clear()
                    BusinessUnit.Items.Add(" ")
                    BusinessUnit.Items.Item(0).Text = " "
                    BusinessUnit.Items.Item(0).Value = 0
                    i = 0
                    obj = CreateObject("EasyAccess.biz")
                    ' Matching is by company name, not ID. Single quotes are doubled to stay valid
                    ' inside the SQL literal, so O'Neil Ltd becomes 'O''Neil Ltd'.
                    Employee = obj.EAGet("BusinessUnit", _
                            "BusinessUnitID, BusinessUnitName", _
                            "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", _
                            9999, _
                            "BusinessUnitName Asc", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)

                    If Not Employee.EOF Then
                        Employee.MoveFirst()
                        Do Until Employee.EOF()
                            If Not IsDBNull(Employee.Fields("BusinessUnitName").Value) Then
                                i += 1
                                BusinessUnit.Items.Add(Employee.Fields("BusinessUnitName").Value)
                                BusinessUnit.Items.Item(i).Text = Employee.Fields("BusinessUnitName").Value
                                BusinessUnit.Items.Item(i).Value = Employee.Fields("BusinessUnitID").Value
                            End If
                            Employee.MoveNext()
                        Loop
                    End If
                    Employee.Close()
                    obj = Nothing
                    '---- End of Business Units
                    '----------------------------
                    '--- Sites
                    '----------------------------
                    SiteDropDown.Items.Clear()
                    ' Unlike the blank-company branch, the site placeholder here has empty text
                    ' and an empty value rather than " " and 0.
                    SiteDropDown.Items.Add(New ListItem("", ""))
                    If Not IsNothing(Company.SelectedItem) Then
                        If Trim(Company.SelectedItem.Text) <> "" Then
                            obj = CreateObject("EasyAccess.biz")
                            ' Only sites of this company that are not tied to a business unit are
                            ' listed. The row limit here is 99999, not 9999.
                            Employee = obj.EAGet("Site", _
                                    "SiteID, SiteName", _
                                    "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", _
                                    99999, _
                                    "SiteName", _
                                    Session("LoginType"), _
                                    Session("LoginID"), _
                                    Session.SessionID)
                            If Not Employee.EOF Then

                                Do Until Employee.EOF()
                                    ' Both the name and the ID must be present, because each row
                                    ' goes straight into a ListItem built from the two values.
                                    If Not IsDBNull(Employee.Fields("SiteName").Value) And Not IsDBNull(Employee.Fields("SiteID").Value) Then

                                        SiteDropDown.Items.Add(New ListItem(Employee.Fields("SiteName").Value, Employee.Fields("SiteID").Value))

                                    End If
                                    Employee.MoveNext()
                                Loop
                            End If
                        End If
                    End If
                    ' Organization and Department are reduced to their placeholders, since their
                    ' choices depend on a site or business unit not yet picked.
                    Organization.Items.Clear()
                    Organization.Items.Add(" ")
                    Organization.Items.Item(0).Text = " "
                    Organization.Items.Item(0).Value = 0
                    Department.Items.Clear()
                    Department.Items.Add(" ")
                    Department.Items.Item(0).Text = " "
                    Department.Items.Item(0).Value = 0
                End If
            End If
        End If

        ' A typed Tier1 value is kept, trimmed; a blank field leaves TmpTier1 Nothing and
        ' Tier1 empty.
        If Trim(Tier1.Text) <> "" Then
            TmpTier1 = Trim(Tier1.Text)
        End If
        Tier1.Text = TmpTier1
        '----------------------
        '--- C O N T A C T S
        '----------------------
        TmpLastChange = ""
        If Not IsNothing(Company.SelectedItem) Then
            'Keep the currently selected assignee so it stays at the top of the rebuilt list.
            Dim currentlySelectedAssignedToValue As String
            ' Both checks guard against no selection and a blank selection, and either one leaves
            ' the saved value unset.
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    currentlySelectedAssignedToValue = AssignedTo.SelectedItem.Text
                End If
            End If
            'Reset that the list items are null.
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(currentlySelectedAssignedToValue)
            'Creating an Object to call the method in the EasyAccess reference DLL file
            'to get the list of AssignedToIDs for that company.
            'Filtering out the ones who's names are Null, then add a Null value at the end
            AssignedTo.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            ' Unlike the earlier queries, the company name is not trimmed here, so trailing spaces
            ' in the item text become part of the match.
            Employee = obj.EAGet("Contact", _
                    "ContactID", _
                    "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", _
                    9999, _
                    "ContactID Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)

            If Not Employee.EOF Then
                Employee.MoveFirst()
            End If
            ' The loop also runs safely on an empty recordset, because EOF is already true and the
            ' body is skipped.
            Do Until Employee.EOF()
                If Not IsDBNull(Employee.Fields("ContactID").Value) Then
                    ' Rows come sorted by ContactID, so duplicates sit next to each other and
                    ' comparing with the previous ID is enough. For example, 7, 7, 9 yields 7 and
                    ' 9.
                    If TmpLastChange <> Employee.Fields("ContactID").Value Then

                        AssignedTo.Items.Add(Employee.Fields("ContactID").Value)
                    End If
                    TmpLastChange = Employee.Fields("ContactID").Value
                End If
                Employee.MoveNext()
            Loop
            Employee.Close()
            obj = Nothing

            'Loop through the Contacts in the localized database and add in fieldReps and Agents
            AgentArray = New DataSet

            ' An empty entry separates company contacts from the agents appended below.
            AssignedTo.Items.Add("")
            obj = CreateObject("BizClass.NET")
            ' BizClass.NET's EAGet returns a DataSet rather than an ADODB recordset, so its rows
            ' are read through Tables(0).
            AgentArray = obj.EAGet("Agents", _
                        "AgentID", _
                        "AgentStatus <> 'Absent'", _
                        99999, _
                        "AgentID Asc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)


            ' Agent IDs are appended as given, with no duplicate check, so an ID that is both a
            ' contact and an agent shows up twice.
            For Each DR In AgentArray.Tables(0).Rows
                AssignedTo.Items.Add(DR("AgentID").ToString)
            Next

            AgentArray.Dispose()
            obj = Nothing
        End If

' Normal completion also falls through to this label, and nothing here runs afterwards.
EndProcedure:

    End Sub

End Class
