Option Strict Off
Option Explicit On
Imports System.Web.UI.WebControls
Partial Public Class Department
    Inherits System.Web.UI.Page

    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDown.SelectedIndexChanged

        ' With Tracing set to "False", any runtime error jumps to the empty ErrorHandler label and
        ' the handler ends quietly. Any other value lets the error reach the page.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            ' Redirect with only a URL ends the response, so the lookups below never run for a
            ' session without a login.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim businessunits As New ADODB.Recordset
        Dim organizations As New ADODB.Recordset
        Dim sites As New ADODB.Recordset
        Dim bizObj As Object
        Dim count As Object = 0

        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            ' A blank company text means the placeholder row is selected. This block and the one
            ' at the second company check exclude each other, so only one of them refills the
            ' lists.
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                'PROCESS BUSINESSUNIT
                BusinessUnitDropDown.Items.Clear()
                ' Every list starts with a blank placeholder whose value is 0. The later checks
                ' against 0 treat that value as "nothing chosen".
                BusinessUnitDropDown.Items.Add(" ")
                BusinessUnitDropDown.Items(0).Text = " "
                BusinessUnitDropDown.Items(0).Value = 0
                ' count is reset after the placeholder sits at index 0, so the first record lands
                ' at index 1, which is the position Items.Add gives it.
                count = 0
                ' For each list a new component instance is created, and bizObj is set to Nothing
                ' once its recordset is back.
                bizObj = CreateObject("EasyAccess.biz")
                'made all parameter specific because the defaults in the class end up messing parameters
                'up with passed objects
                businessunits = bizObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                'added the following to dispose of bizObj object to save memory
                bizObj = Nothing

                ' EOF being False means there is at least one row. MoveFirst rewinds before the
                ' walk.
                If businessunits.EOF = False Then
                    businessunits.MoveFirst()
                    Do While businessunits.EOF = False
                        'MAKE SURE DataItem ISN'T NULL
                        If Not IsDBNull(businessunits.Fields("BusinessUnitName").Value) Then
                            ' count only advances for rows that were actually added, so
                            ' Items(count) is always the item just appended. Rows with a null name
                            ' are skipped and take no index.
                            count = count + 1
                            BusinessUnitDropDown.Items.Add(businessunits.Fields("BusinessUnitName").Value)
                            BusinessUnitDropDown.Items(count).Text = businessunits.Fields("BusinessUnitName").Value
                            BusinessUnitDropDown.Items(count).Value = businessunits.Fields("BusinessUnitID").Value
                        End If
                        businessunits.MoveNext()
                    Loop
                End If
                'breaks link to db
                businessunits.Close()
                bizObj = Nothing

                'PROCESS SITE
                SiteDropDown.Items.Clear()
                SiteDropDown.Items.Add(" ")
                SiteDropDown.Items(0).Text = " "
                SiteDropDown.Items(0).Value = 0
                count = 0
                bizObj = CreateObject("EasyAccess.biz")
                'made all parameter specific because the defaults in the class end up messing parameters
                'up with passed objects
                sites = bizObj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                'added the following to dispose of bizObj object to save memory
                bizObj = Nothing

                ' The sites query returns only sites with neither a company nor a business unit.
                If sites.EOF = False Then
                    sites.MoveFirst()
                    Do While sites.EOF = False
                        'MAKE SURE DataItem ISN'T NULL
                        If Not IsDBNull(sites.Fields("SiteName").Value) Then
                            count = count + 1
                            SiteDropDown.Items.Add(sites.Fields("SiteName").Value)
                            SiteDropDown.Items(count).Text = sites.Fields("SiteName").Value
                            SiteDropDown.Items(count).Value = sites.Fields("SiteID").Value
                        End If
                        sites.MoveNext()
                    Loop
                End If
                'breaks link to db
                sites.Close()
                bizObj = Nothing

                If SiteDropDown.Items.Count() < 1 Then
                    SiteDropDown.Items.Add(New ListItem(" ", 0))
                End If

                'PROCESS ORGANIZATION
                OrganizationDropDown.Items.Clear()
                OrganizationDropDown.Items.Add(" ")
                OrganizationDropDown.Items(0).Text = " "
                OrganizationDropDown.Items(0).Value = 0
                count = 0
                bizObj = CreateObject("EasyAccess.biz")
                'made all parameter specific because the defaults in the class end up messing parameters
                'up with passed objects
                organizations = bizObj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                'added the following to dispose of bizObj object to save memory
                bizObj = Nothing

                ' The organizations query returns only organizations with no site, no business
                ' unit and no company.
                If organizations.EOF = False Then
                    organizations.MoveFirst()
                    Do While organizations.EOF = False
                        'MAKE SURE DataItem ISN'T NULL
                        If Not IsDBNull(organizations.Fields("OrganizationName").Value) Then
                            count = count + 1
                            OrganizationDropDown.Items.Add(organizations.Fields("OrganizationName").Value)
                            OrganizationDropDown.Items(count).Text = organizations.Fields("OrganizationName").Value
                            OrganizationDropDown.Items(count).Value = organizations.Fields("OrganizationID").Value
                        End If
                        organizations.MoveNext()
                    Loop
                End If
                'breaks link to db
                organizations.Close()
                bizObj = Nothing

                If OrganizationDropDown.Items.Count() < 1 Then
                    OrganizationDropDown.Items.Add(New ListItem(" ", 0))
                End If

            End If
        End If

        'tNote - if you just click Add in admin --> choose a site the company drop down jumps into effect
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            If Trim(CompanyDropDown.SelectedItem.Text) <> "" Then
                ' A company row with text but value 0 is handled like the placeholder, and none of
                ' the lists are refilled.
                If CompanyDropDown.SelectedItem.Value <> 0 Then

                    Dim where As String = ""

                    'PROCESS BUSINESSUNIT
                    BusinessUnitDropDown.Items.Clear()
                    BusinessUnitDropDown.Items.Add(" ")
                    BusinessUnitDropDown.Items(0).Text = " "
                    BusinessUnitDropDown.Items(0).Value = 0
                    count = 0

                    ' CLng turns the selected value into a whole number before it is joined into
                    ' the filter text. A value that does not convert raises an error, which goes
                    ' to ErrorHandler when Tracing is "False".
                    bizObj = CreateObject("EasyAccess.biz")
                    'made all parameter specific because the defaults in the class end up messing parameters
                    'up with passed objects
                    businessunits = bizObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value), 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    'added the following to dispose of bizObj object to save memory
                    bizObj = Nothing

                    If businessunits.EOF = False Then
                        businessunits.MoveFirst()
                        Do While businessunits.EOF = False
                            'MAKE SURE DataItem ISN'T NULL
                            If Not IsDBNull(businessunits.Fields("BusinessUnitName").Value) Then
                                count = count + 1
                                BusinessUnitDropDown.Items.Add(businessunits.Fields("BusinessUnitName").Value)
                                BusinessUnitDropDown.Items(count).Text = businessunits.Fields("BusinessUnitName").Value
                                BusinessUnitDropDown.Items(count).Value = businessunits.Fields("BusinessUnitID").Value
                            End If
                            businessunits.MoveNext()
                        Loop
                    End If

                    'breaks link to db
                    businessunits.Close()
                    bizObj = Nothing

                    'PROCESS SITE
                    SiteDropDown.Items.Clear()
                    ' In this branch the site placeholder has empty text rather than " ", but its
                    ' value is still 0.
                    SiteDropDown.Items.Add(New ListItem("", 0))

                    If Not IsNothing(CompanyDropDown.SelectedItem) Then
                        ' The sites query only runs for a numeric, nonzero company value. It
                        ' matches the company's sites that have no business unit.
                        If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                            If CompanyDropDown.SelectedItem.Value <> 0 Then


                                ' The query uses 99999 and an order of "SiteName" here, where the
                                ' other lookups use 9999 and "... Asc".
                                bizObj = CreateObject("EasyAccess.biz")
                                'made all parameter specific because the defaults in the class end up messing parameters
                                'up with passed objects
                                sites = bizObj.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                'added the following to dispose of bizObj object to save memory
                                bizObj = Nothing

                                If sites.EOF = False Then

                                    Do While sites.EOF = False
                                        'MAKE SURE DataItem ISN'T NULL
                                        If Not IsDBNull(sites.Fields("SiteName").Value) And Not IsDBNull(sites.Fields("SiteID").Value) Then
                                            ' Both the name and the ID are checked for null,
                                            ' because the ListItem is built from both. There is no
                                            ' MoveFirst here, so the walk starts from wherever the
                                            ' recordset is positioned when it comes back.
                                            SiteDropDown.Items.Add(New ListItem(sites.Fields("SiteName").Value, sites.Fields("SiteID").Value))
                                        End If
                                        sites.MoveNext()
                                    Loop
                                End If
                            End If
                        End If
                    End If

                    sites.Close()
                    bizObj = Nothing

                    'PROCESS ORGANIZATION
                    OrganizationDropDown.Items.Clear()
                    OrganizationDropDown.Items.Add(New ListItem("", 0))
                    bizObj = CreateObject("EasyAccess.biz")
                    'made all parameter specific because the defaults in the class end up messing parameters
                    'up with passed objects
                    organizations = bizObj.EAGet("Organization", "OrganizationID, OrganizationName", "((SiteID = 0 or SiteID Is Null) or (BusinessUnitID = 0 or BusinessUnitID Is Null)) and CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value), 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    'added the following to dispose of bizObj object to save memory
                    bizObj = Nothing

                    ' These rows belong to the chosen company and lack a site or a business unit.
                    ' The filter joins those two tests with "or", so a row missing just one of
                    ' them still matches.
                    If organizations.EOF = False Then
                        organizations.MoveFirst()
                        Do While organizations.EOF = False
                            'MAKE SURE DataItem ISN'T NULL
                            If Not IsDBNull(organizations.Fields("OrganizationName").Value) Then
                                ' New ListItem sets text and value in one step, so no index
                                ' counter is needed in this loop.
                                OrganizationDropDown.Items.Add(New ListItem(organizations.Fields("OrganizationName").Value, organizations.Fields("OrganizationID").Value))
                            End If
                            organizations.MoveNext()
                        Loop
                    End If
                    'breaks link to db
                    organizations.Close()
                    bizObj = Nothing

                End If
            End If
        End If

        Exit Sub
        'error handling code
ErrorHandler:
    End Sub

    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim organizations As New ADODB.Recordset
        Dim count As Object = 0
        Dim bizObj As Object
        Dim siteID As String = SiteDropDown.SelectedItem.Value

        ' siteID is a String, and Option Strict Off compares it to 0 as a number. The "0"
        ' placeholder therefore leaves the organization list as it was.
        If Not IsNothing(SiteDropDown.SelectedItem) And siteID <> 0 Then

            'PROCESS ORGANIZATION
            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            ' The organization list is rebuilt from the placeholder plus only those organizations
            ' whose SiteID equals the chosen site.
            OrganizationDropDown.Items(0).Value = 0
            count = 0

            bizObj = CreateObject("EasyAccess.biz")
            'made all parameter specific because the defaults in the class end up messing parameters
            'up with passed objects
            organizations = bizObj.EAGet("Organization", "OrganizationID, OrganizationName", "SiteID = " & CLng(siteID), 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'added the following to dispose of bizObj object to save memory
            bizObj = Nothing

            If organizations.EOF = False Then
                organizations.MoveFirst()
                Do While organizations.EOF = False
                    'MAKE SURE DataItem ISN'T NULL
                    If Not IsDBNull(organizations.Fields("OrganizationName").Value) Then
                        count = count + 1
                        OrganizationDropDown.Items.Add(organizations.Fields("OrganizationName").Value)
                        OrganizationDropDown.Items(count).Text = organizations.Fields("OrganizationName").Value
                        OrganizationDropDown.Items(count).Value = organizations.Fields("OrganizationID").Value
                    End If
                    organizations.MoveNext()
                Loop
            End If
            'breaks link to db
            organizations.Close()
            bizObj = Nothing

        End If

        Exit Sub
        'error handling code
ErrorHandler:
    End Sub
End Class
