Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpRequest
Imports System.Configuration.ConfigurationManager
Partial Public Class Contact
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    Private Sub BusinessUnitDropdown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitDropdown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim counter, EasyAccess
        Dim objRs As New ADODB.Recordset

        counter = 0

        Dim BusinessUnitValue As String
        BusinessUnitValue = BusinessUnitDropdown.SelectedItem.Value

        If BusinessUnitValue = 0 Then
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
        End If


        If Not IsNothing(BusinessUnitDropdown.SelectedItem) And BusinessUnitValue <> 0 Then

            Dim Where As String
            Where = ""


            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0

            '''''''' Get list of sites for the selected Business
            counter = 0
            EasyAccess = CreateObject("EasyAccess.biz")

            objRs = EasyAccess.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & BusinessUnitValue, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objRs.EOF Then
                objRs.MoveFirst()

                While Not objRs.EOF
                    If IsDBNull(objRs.Fields("SiteName").Value) <> True Then
                        ' add one to the counter
                        counter = counter + 1
                        ' add a new item in the dropdownlist and set it tothelead name from the recordset
                        SiteDropDown.Items.Add(objRs.Fields("SiteName").Value)
                        ' set the value for the newly added item ( or the one just created )
                        SiteDropDown.Items(counter).Text = objRs.Fields("SiteName").Value
                        ' set the value for the newly added item ( or the one just created )
                        SiteDropDown.Items(counter).Value = objRs.Fields("SiteID").Value
                    End If
                    objRs.MoveNext()
                End While
            End If
            ' close the recordset and connection to the database
            objRs.Close()
            EasyAccess = Nothing

        End If

        OrganizationDropDown.Items.Clear()
        OrganizationDropDown.Items.Add(" ")
        OrganizationDropDown.Items(0).Text = " "
        OrganizationDropDown.Items(0).Value = 0


        DepartmentDropDown.Items.Clear()
        DepartmentDropDown.Items.Add(" ")
        DepartmentDropDown.Items(0).Text = " "
        DepartmentDropDown.Items(0).Value = 0

        ' Get list of Organization for the selected busineess
        counter = 0
        EasyAccess = CreateObject("EasyAccess.biz")

        objRs = EasyAccess.EAGet("Organization", "OrganizationID, OrganizationName", "BusinessUnitID = " & BusinessUnitValue & " AND  SiteID=0", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not objRs.EOF Then
            objRs.MoveFirst()

            While Not objRs.EOF
                If IsDBNull(objRs.Fields("OrganizationName").Value) <> True Then
                    ' add one to the counter
                    counter = counter + 1
                    ' add a new item in the dropdownlist and set it to the lead name from the recordset
                    OrganizationDropDown.Items.Add(objRs.Fields("OrganizationName").Value)
                    ' set the value for the newly added item ( or the one just created )
                    OrganizationDropDown.Items(counter).Text = objRs.Fields("OrganizationName").Value
                    ' set the value for the newly added item ( or the one just created )
                    OrganizationDropDown.Items(counter).Value = objRs.Fields("OrganizationID").Value
                End If
                objRs.MoveNext()
            End While
        End If
        ' close the recordset and connection to the database
        objRs.Close()
        EasyAccess = Nothing

        'get list of Dept for the selected Businessunit 
        counter = 0
        EasyAccess = CreateObject("EasyAccess.biz")

        objRs = EasyAccess.EAGet("Department", "DepartmentID, DepartmentName", "BusinessUnitID = " & BusinessUnitValue & " AND OrganizationID = 0 AND SiteID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not objRs.EOF Then
            objRs.MoveFirst()

            While Not objRs.EOF
                If IsDBNull(objRs.Fields("DepartmentName").Value) <> True Then
                    ' add one to the counter
                    counter = counter + 1
                    ' add a new item in the dropdownlist and set it tothelead name from the recordset
                    DepartmentDropDown.Items.Add(objRs.Fields("DepartmentName").Value)
                    ' set the value for the newly added item ( or the one just created )
                    DepartmentDropDown.Items(counter).Text = objRs.Fields("DepartmentName").Value
                    ' set the value for the newly added item ( or the one just created )
                    DepartmentDropDown.Items(counter).Value = objRs.Fields("DepartmentID").Value
                End If
                objRs.MoveNext()
            End While
        End If
        ' close the recordset and connection to the database
        objRs.Close()
        EasyAccess = Nothing
ErrorHandler:
    End Sub

    Private Sub OrganizationDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim counter, EasyAccess
        Dim objRs As New ADODB.Recordset

        counter = 0

        Dim OrganizationValue As String = OrganizationDropDown.SelectedItem.Value


        If Not IsNothing(OrganizationDropDown.SelectedItem.Text) And OrganizationValue <> 0 Then

            DepartmentDropDown.Items.Clear()
            DepartmentDropDown.Items.Add(" ")
            DepartmentDropDown.Items(0).Text = " "
            DepartmentDropDown.Items(0).Value = 0

            ' get the Departments for the selected Organization
            counter = 0
            EasyAccess = CreateObject("EasyAccess.biz")

            objRs = EasyAccess.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationID = " & OrganizationValue, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objRs.EOF Then
                objRs.MoveFirst()

                While Not objRs.EOF
                    If IsDBNull(objRs.Fields("DepartmentName").Value) <> True Then
                        ' add one to the counter
                        counter = counter + 1
                        ' add a new item in the dropdownlist and set it tothelead name from the recordset
                        DepartmentDropDown.Items.Add(objRs.Fields("DepartmentName").Value)
                        ' set the value for the newly added item ( or the one just created )
                        DepartmentDropDown.Items(counter).Text = objRs.Fields("DepartmentName").Value
                        ' set the value for the newly added item ( or the one just created )
                        DepartmentDropDown.Items(counter).Value = objRs.Fields("DepartmentID").Value
                    End If
                    objRs.MoveNext()
                End While
            End If
            ' close the recordset and connection to the database
            objRs.Close()
            EasyAccess = Nothing
        End If

        If OrganizationValue = 0 Then
            DepartmentDropDown.Items.Clear()
            DepartmentDropDown.Items.Add(New ListItem("", 0))
        End If


ErrorHandler:
    End Sub

    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim counter, EasyAccess
        Dim objRs As New ADODB.Recordset

        counter = 0
        Dim strWhere As String

        If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
            strWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            strWhere = " CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnitDropdown.SelectedItem.Text) = "" Then
            strWhere = strWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            strWhere = strWhere & " and BusinessUnitName = '" & Replace(BusinessUnitDropdown.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            strWhere = strWhere & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If

        Dim SiteValue As String = SiteDropDown.SelectedItem.Value


        If Not IsNothing(SiteDropDown.SelectedItem.Text) And SiteValue <> 0 Then


            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            OrganizationDropDown.Items(0).Value = 0

            counter = 0
            EasyAccess = CreateObject("EasyAccess.biz")

            objRs = EasyAccess.EAGet("Organization", "OrganizationID, OrganizationName", "SiteID = " & SiteValue, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objRs.EOF Then
                objRs.MoveFirst()

                While Not objRs.EOF
                    If IsDBNull(objRs.Fields("OrganizationName").Value) <> True Then
                        ' add one to the counter
                        counter = counter + 1
                        ' add a new item in the dropdownlist and set it to the lead name from the recordset
                        OrganizationDropDown.Items.Add(objRs.Fields("OrganizationName").Value)
                        ' set the value for the newly added item ( or the one just created )
                        OrganizationDropDown.Items(counter).Text = objRs.Fields("OrganizationName").Value
                        ' set the value for the newly added item ( or the one just created )
                        OrganizationDropDown.Items(counter).Value = objRs.Fields("OrganizationID").Value
                    End If
                    objRs.MoveNext()
                End While
            End If
            ' close the recordset and connection to the database
            objRs.Close()
            EasyAccess = Nothing


        End If

        If SiteValue = 0 Then
            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(New ListItem("", 0))
        End If

        DepartmentDropDown.Items.Clear()
        DepartmentDropDown.Items.Add(New ListItem("", 0))

        ' Get list of Departments for the selected Facility with data stored in the Department table
        counter = 0
        EasyAccess = CreateObject("EasyAccess.biz")

        objRs = EasyAccess.EAGet("Department", "DepartmentID, DepartmentName", strWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not objRs.EOF Then
            objRs.MoveFirst()

            While Not objRs.EOF
                If IsDBNull(objRs.Fields("DepartmentName").Value) <> True Then
                    ' add one to the counter
                    counter = counter + 1
                    ' add a new item in the dropdownlist and set it to the lead name from the recordset
                    DepartmentDropDown.Items.Add(objRs.Fields("DepartmentName").Value)
                    ' set the value for the newly added item ( or the one just created )
                    DepartmentDropDown.Items(counter).Text = objRs.Fields("DepartmentName").Value
                    ' set the value for the newly added item ( or the one just created )
                    DepartmentDropDown.Items(counter).Value = objRs.Fields("DepartmentID").Value
                End If
                objRs.MoveNext()
            End While
        End If
        ' close the recordset and connection to the database
        objRs.Close()
        EasyAccess = Nothing


ErrorHandler:
    End Sub

End Class
