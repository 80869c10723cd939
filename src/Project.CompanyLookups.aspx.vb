' Rebuilds the cascading lookup lists after the user picks a company. It first checks that a
' session is logged in, then fills the BusinessUnit, Site, Organization and Department dropdowns
' in turn, each from an EasyAccess.biz EAGet query. All four queries share one filter string,
' Comp, which grows when the company is blank. It then refills AssignedTo with the company's
' contact IDs and puts the focus on BusinessUnit.
Imports FreeTextBoxControls
Imports System.Web.Mail

Partial Public Class Project
    Inherits System.Web.UI.Page

    Private Sub Company_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim lookupvalue,oldvalue As String

        ' Only when Tracing is exactly "False" does a runtime error jump to ExitHandler and end
        ' the handler quietly. Otherwise errors are raised as usual, so tracing shows them.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ExitHandler
        End If

        ' A missing LoggedIn entry means the session has expired. Redirect sends the user to the
        ' login page before any lookups run.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BusinessObject As Object
        Dim RecCount As Object
        Dim Comp As String
        Dim MyRST As New ADODB.Recordset
        Dim Contact As String

        RecCount = 0
        Contact = ""

        ' Single quotes are doubled for the SQL literal, so "O'Brien" becomes "CompanyName =
        ' 'O''Brien'". A blank company text instead matches rows whose CompanyID is 0 or Null.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                Comp = "(CompanyID = 0 or CompanyID is Null) "
            Else
                Comp = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        'Added for Sub-Dropdowns
        BusinessUnit.Items.Clear()
        ' Item 0 is a blank entry with value 0. Because of it, the RecCount counter below always
        ' equals the index of the item just added.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0

        RecCount = 0
        BusinessObject = CreateObject("EasyAccess.biz")
        ' EAGet receives the table, the columns, the Comp filter, a sort order and the caller's
        ' session identity. It returns an ADODB recordset that is walked from the start.
        MyRST = BusinessObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", Comp, 9999, "BusinessUnitName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

         If Not MyRST.EOF Then
            MyRST.MoveFirst()
            Do While Not MyRST.EOF ' do this loop until EOF 
                ' Rows with a Null name are skipped without raising RecCount, so the indexes stay
                ' in step with the list.
                If IsDBNull(MyRST.Fields("BusinessUnitName").Value) Then
                Else
                    RecCount = RecCount + 1
                    BusinessUnit.Items.Add(MyRST.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(RecCount).Text = MyRST.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(RecCount).Value = MyRST.Fields("BusinessUnitID").Value
                End If
                MyRST.MoveNext() ' move on to next record in the list
            Loop
        End If
        MyRST.Close() ' all done with recordset so close it
        BusinessObject = Nothing ' kill the object (freeing up memory)

        ' For a blank company the filter is narrowed before each lower level is queried. By the
        ' Department query, Comp reads "(CompanyID = 0 or CompanyID is Null)  and (BusinessUnitID
        ' = 0 or BusinessUnitID is Null)  and (SiteID = 0 ...)  and (OrganizationID = 0 ...)".
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                Comp = Comp & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If


        'Added for Sub-Dropdowns
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        SiteDropDown.Items(0).Value = 0

        RecCount = 0
        BusinessObject = CreateObject("EasyAccess.biz")
        ' The Site query uses the same Comp as the BusinessUnit query, plus the BusinessUnitID
        ' condition when the company is blank.
        MyRST = BusinessObject.EAGet("Site", "SiteID, SiteName", Comp, 9999, "SiteName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        If Not MyRST.EOF Then
            MyRST.MoveFirst()
            Do While Not MyRST.EOF ' do this loop until EOF 
                If IsDBNull(MyRST.Fields("SiteName").Value) Then
                Else
                    RecCount = RecCount + 1
                    SiteDropDown.Items.Add(MyRST.Fields("SiteName").Value)
                    SiteDropDown.Items(RecCount).Text = MyRST.Fields("SiteName").Value
                    SiteDropDown.Items(RecCount).Value = MyRST.Fields("SiteID").Value
                End If
                MyRST.MoveNext() ' move on to next record in the list
            Loop
        End If
        MyRST.Close() ' all done with recordset so close it
        BusinessObject = Nothing ' kill the object (freeing up memory)

        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If


        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                Comp = Comp & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        'Added for Sub-Dropdowns
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        RecCount = 0
        BusinessObject = CreateObject("EasyAccess.biz")
        ' Organization follows the same pattern as Site. For a blank company its filter also
        ' carries the SiteID condition added just above.
        MyRST = BusinessObject.EAGet("Organization", "OrganizationID, OrganizationName", Comp, 9999, "OrganizationName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        If Not MyRST.EOF Then
            MyRST.MoveFirst()
            Do While Not MyRST.EOF ' do this loop until EOF 
                If IsDBNull(MyRST.Fields("OrganizationName").Value) Then
                Else
                    RecCount = RecCount + 1
                    Organization.Items.Add(MyRST.Fields("OrganizationName").Value)
                    Organization.Items(RecCount).Text = MyRST.Fields("OrganizationName").Value
                    Organization.Items(RecCount).Value = MyRST.Fields("OrganizationID").Value
                End If
                MyRST.MoveNext() ' move on to next record in the list
            Loop
        End If
        MyRST.Close() ' all done with recordset so close it
        BusinessObject = Nothing ' kill the object (freeing up memory)

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If


        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                Comp = Comp & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        RecCount = 0
        BusinessObject = CreateObject("EasyAccess.biz")
        ' Department is the last level in the cascade. For a blank company it gets the full chain
        ' of Null/0 ID conditions.
        MyRST = BusinessObject.EAGet("Department", "DepartmentID, DepartmentName", Comp, 9999, "DepartmentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

         If Not MyRST.EOF Then
            MyRST.MoveFirst()
            Do While Not MyRST.EOF ' do this loop until EOF 
                If IsDBNull(MyRST.Fields("DepartmentName").Value) Then
                Else
                    RecCount = RecCount + 1
                    Department.Items.Add(MyRST.Fields("DepartmentName").Value)
                    Department.Items(RecCount).Text = MyRST.Fields("DepartmentName").Value
                    Department.Items(RecCount).Value = MyRST.Fields("DepartmentID").Value
                End If
                MyRST.MoveNext() ' move on to next record in the list
            Loop
        End If
        MyRST.Close() ' all done with recordset so close it
        BusinessObject = Nothing ' kill the object (freeing up memory)

        If Trim(Tier1.Text) <> "" Then
            ' A typed Tier1 value is kept, trimmed; a blank field leaves lookupvalue Nothing and
            ' Tier1 empty.
            lookupvalue = Trim(Tier1.Text)
        End If
        Tier1.Text = lookupvalue

        Contact = ""
        ' The current AssignedTo choice is saved before the list is cleared. It is then re-added
        ' as the first item, so the user's selection survives the refresh.
        If Not IsNothing(Company.SelectedItem) Then
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    Oldvalue = AssignedTo.SelectedItem.Text
                End If
            End If
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(Oldvalue)
            ' A blank entry follows the saved value and comes before the contact IDs.
            AssignedTo.Items.Add(" ")
            BusinessObject = CreateObject("EasyAccess.biz")
            ' Contact IDs are sorted in ascending order. This puts repeated IDs next to each
            ' other, which the duplicate check below depends on.
            MyRST = BusinessObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not MyRST.EOF Then
                    MyRST.MoveFirst()
            End If
            Do While Not MyRST.EOF
                If IsDBNull(MyRST.Fields("ContactID").Value) Then
                Else
                    ' Contact holds the last ID added. An ID is added only when it differs from
                    ' the previous row, so each run of repeated IDs is listed once.
                    If Contact <> MyRST.Fields("ContactID").Value Then
                        AssignedTo.Items.Add(MyRST.Fields("ContactID").Value)
                    End If
                    Contact = MyRST.Fields("ContactID").Value
                End If
                MyRST.MoveNext()
            Loop
            MyRST.Close()
            BusinessObject = Nothing
        End If
        ' Focus moves to BusinessUnit, the next dropdown in the cascade after Company.
        SetFocus(BusinessUnit)
' The error handler jumps here, so the sub ends without further output.
ExitHandler:
    End Sub

End Class
