' Keeps three cascading drop-down lists in step: choosing a company refills the business unit and
' site lists, and choosing a business unit refills the site list. Each refill clears the list,
' puts a placeholder with value 0 at index 0, then appends rows from an ADODB recordset returned
' by the EasyAccess.biz COM object's EAGet call. Every EAGet call also passes the session's
' LoginType, LoginID and SessionID. Selected ids go through IdValue before being joined into the
' filter text. Both handlers send a logged-out user to the login page before any query.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB


Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' With blank company text, loads the business units and sites tied to no company (CompanyID 0
    ''' or null). With company value 0, leaves the lists as they are. Otherwise loads that company's
    ''' business units and the sites that belong to it but to no business unit.
    ''' </summary>
    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles CompanyDropDown.SelectedIndexChanged
        ' Errors are trapped only when Tracing is "False". Otherwise exceptions propagate to the
        ' page. A trapped error jumps to the end and shows a message; the lists can be left partly
        ' filled.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim ErrMsg, EasyMsg As String

        ' Check if the User has logged in or not.
        If Session("LoggedIn") Is Nothing Then
            ' User not log in yet. Direct to login page
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BizzObj As Object
        Dim rs As New ADODB.Recordset
        Dim itemIndex As Object
        Dim BoxValue As String
        Dim CountBox1 As Integer
        itemIndex = 0

        If IsNothing(CompanyDropDown.SelectedItem) = False Then
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                BusinessUnitDropDown.Items.Clear()
                BusinessUnitDropDown.Items.Add(" ")
                BusinessUnitDropDown.Items(0).Text = " "
                ' Index 0 is the placeholder with value 0. itemIndex counts only the rows actually added,
                ' so Items(itemIndex) is always the item just appended. Rows with a null name are skipped
                ' without advancing itemIndex.
                BusinessUnitDropDown.Items(0).Value = 0

                itemIndex = 0
                BizzObj = CreateObject("EasyAccess.biz")
                ' Business units whose CompanyID is 0 or null, sorted by name.
                rs = BizzObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' EOF right after the query means there are no rows, so the loop is skipped and
                ' the list keeps only its placeholder.
                If rs.EOF = False Then
                    rs.MoveFirst()
                    While Not rs.EOF
                        If IsDBNull(rs.Fields("BusinessUnitName").Value) = False Then
                            itemIndex = itemIndex + 1
                            BusinessUnitDropDown.Items.Add(rs.Fields("BusinessUnitName").Value)
                            BusinessUnitDropDown.Items(itemIndex).Text = rs.Fields("BusinessUnitName").Value()
                            BusinessUnitDropDown.Items(itemIndex).Value = rs.Fields("BusinessUnitID").Value()
                        End If

                        rs.MoveNext()
                    End While
                End If
                rs.Close()
                BizzObj = Nothing

                ' The site list is rebuilt the same way, keeping only sites that have neither a
                ' business unit nor a company.
                SiteDropDown.Items.Clear()
                SiteDropDown.Items.Add(" ")
                SiteDropDown.Items(0).Text = " "
                SiteDropDown.Items(0).Value = 0

                itemIndex = 0
                BizzObj = CreateObject("EasyAccess.biz")
                rs = BizzObj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs.EOF = False Then
                    rs.MoveFirst()
                    While Not rs.EOF
                        If IsDBNull(rs.Fields("SiteName").Value) = False Then
                            itemIndex = itemIndex + 1
                            SiteDropDown.Items.Add(rs.Fields("SiteName").Value)
                            SiteDropDown.Items(itemIndex).Text = rs.Fields("SiteName").Value()
                            SiteDropDown.Items(itemIndex).Value = rs.Fields("SiteID").Value()
                        End If

                        rs.MoveNext()
                    End While
                End If
                rs.Close()
                BizzObj = Nothing

                If SiteDropDown.Items.Count < 1 Then
                    SiteDropDown.Items.Add(New ListItem(" ", 0))
                End If
            End If
        End If
        ' Blank text was handled by the block above, and value 0 means the placeholder was picked,
        ' so both branches do nothing here. Only a real company id reaches the Else branch.
        If IsNothing(CompanyDropDown.SelectedItem) = False Then
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
            ElseIf CompanyDropDown.SelectedItem.Value = 0 Then
            Else
                BoxValue = ""

                BusinessUnitDropDown.Items.Clear()
                BusinessUnitDropDown.Items.Add(" ")
                BusinessUnitDropDown.Items(0).Text = " "
                BusinessUnitDropDown.Items(0).Value = 0

                itemIndex = 0
                BizzObj = CreateObject("EasyAccess.biz")
                ' For a selected value of "12", the filter becomes "CompanyID = 12".
                rs = BizzObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & IdValue(CompanyDropDown.SelectedItem.Value), 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs.EOF = False Then
                    rs.MoveFirst()
                    While Not rs.EOF
                        If IsDBNull(rs.Fields("BusinessUnitName").Value) = False Then
                            itemIndex = itemIndex + 1
                            BusinessUnitDropDown.Items.Add(rs.Fields("BusinessUnitName").Value)
                            BusinessUnitDropDown.Items(itemIndex).Text = rs.Fields("BusinessUnitName").Value()
                            BusinessUnitDropDown.Items(itemIndex).Value = rs.Fields("BusinessUnitID").Value()
                        End If

                        rs.MoveNext()
                    End While
                End If
                rs.Close()
                BizzObj = Nothing

                SiteDropDown.Items.Clear()
                ' This placeholder has empty text rather than the single space used elsewhere, but
                ' still has value 0.
                SiteDropDown.Items.Add(New ListItem("", 0))

                If Not IsNothing(CompanyDropDown.SelectedItem) Then
                    If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                        BizzObj = CreateObject("EasyAccess.biz")
                        ' For company 12, the filter is "(CompanyID = 12) and (BusinessUnitID = 0
                        ' or BusinessUnitID Is Null)", which picks sites attached to the company
                        ' directly rather than through a unit.
                        rs = BizzObj.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & IdValue(CompanyDropDown.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If rs.EOF = False Then
                            While Not rs.EOF
                                ' Rows are added with New ListItem, so no index counter is needed.
                                ' A row is skipped if either its name or its id is null. And
                                ' evaluates both tests before combining them.
                                If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                                    SiteDropDown.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
                                End If
                                rs.MoveNext()
                            End While
                        End If
                    End If
                End If
                rs.Close()
                BizzObj = Nothing
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Runs only when Tracing is "False". The alert is registered under the key "LoadError",
        ' which both handlers use, so at most one such script is emitted per request for this page
        ' type.
        ClientScript.RegisterStartupScript(Me.GetType(), "LoadError", "alert('The lists could not be loaded. Please try again.');", True)

    End Sub

    ''' <summary>
    ''' Reloads the site list for the chosen business unit. When the placeholder (value 0) is
    ''' picked, the site list is left unchanged.
    ''' </summary>
    Private Sub BusinessUnitDropdown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnitDropDown.SelectedIndexChanged
        ' Same trapping rule as the company handler: errors are caught only when Tracing is
        ' "False".
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim ErrMsg, EasyMsg As String

        ' Check if the User has logged in or not.
        If Session("LoggedIn") Is Nothing Then
            ' User not log in yet. Direct to login page
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BizzObj As Object
        Dim rs As New ADODB.Recordset
        Dim itemIndex As Object
        Dim iCompanyID, iBusinessUnitID As String
        Dim BoxValue As String
        Dim CountBox1 As Integer
        itemIndex = 0
        iBusinessUnitID = BusinessUnitDropDown.SelectedItem.Value

        ' iBusinessUnitID is a string, so the comparison with 0 converts it to a number. "0" keeps
        ' the current sites, and "7" leads to the filter "BusinessUnitID = 7".
        If IsNothing(BusinessUnitDropDown.SelectedItem) = False And iBusinessUnitID <> 0 Then
            BoxValue = ""

            ' Sites are rebuilt with the same placeholder-then-rows pattern. itemIndex points at
            ' the item just appended, and rows with a null name are skipped.
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0

            itemIndex = 0
            BizzObj = CreateObject("EasyAccess.biz")
            rs = BizzObj.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & IdValue(iBusinessUnitID), 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While Not rs.EOF
                    If IsDBNull(rs.Fields("SiteName").Value) = False Then
                        itemIndex = itemIndex + 1
                        SiteDropDown.Items.Add(rs.Fields("SiteName").Value)
                        SiteDropDown.Items(itemIndex).Text = rs.Fields("SiteName").Value()
                        SiteDropDown.Items(itemIndex).Value = rs.Fields("SiteID").Value()
                    End If

                    rs.MoveNext()
                End While
            End If
            rs.Close()
            BizzObj = Nothing

        End If
        Exit Sub
ErrorHandler:
        ClientScript.RegisterStartupScript(Me.GetType(), "LoadError", "alert('The site list could not be loaded. Please try again.');", True)

    End Sub

    ''' <summary>
    ''' Parses the text as a Long and writes it back in invariant culture, so only an integer's
    ''' digits and sign reach the filter text. NumberStyles.Integer allows surrounding whitespace
    ''' and a leading sign: " 42" gives "42", and "+007" gives "7". Input such as "4.2" or "abc"
    ''' raises FormatException, and values beyond the Long range raise OverflowException. Either
    ''' exception goes to the caller's ErrorHandler when trapping is on.
    ''' </summary>
    Private Shared Function IdValue(ByVal value As String) As String
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
