' Handles two cascading drop-down postbacks on the SLA page. A change of provider department
' refills the provider contact list. A change of receiver company refills the receiver business
' unit, site, organization, department and contact lists. Each list is cleared to one blank
' placeholder item, then filled from ADODB recordsets returned by the late-bound EasyAccess.biz
' object's EAGet call. That call takes a table, a column, a filter, a row limit of 9999, a sort
' order and the session's login type, login ID and session ID. Selected texts go into the filters
' with single quotes doubled, and focus then moves to the next list in the chain.
Imports System.Security.Cryptography
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Net.Mail
Imports Biz.util
Imports Biz.utilReport

Partial Public Class sla
    Inherits System.Web.UI.Page

    'GLOBAL VARIABLE DECLARATION

    Private Sub ProviderDepartment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProviderDepartment.SelectedIndexChanged

        ' When the session's Tracing value is "False", any runtime error jumps to the label at the
        ' end and the handler returns quietly, possibly leaving the contact list only partly
        ' filled; otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ' A missing LoggedIn value sends the user to the login page with SessionTimeout=True in
        ' the query string.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim Contact As Object
        Dim oRs As New Recordset
        Dim strBusinessUnit As String
        Dim strCompany As String
        Dim strSite As String
        Dim strOrganization As String
        Dim strDepartment As String
        Dim iCount As Object

        iCount = 0
        ' All five provider selections are read because the contact filter narrows on every level
        ' of the hierarchy.
        strBusinessUnit = ProviderBusinessUnit.SelectedItem.Text
        strCompany = ProviderCompany.SelectedItem.Text
        strSite = ProviderSite.SelectedItem.Text
        strOrganization = ProviderOrganization.SelectedItem.Text
        strDepartment = ProviderDepartment.SelectedItem.Text

        'clear contact
        ProviderContact.Items.Clear()
        ' Index 0 holds a blank placeholder, so real items start at index 1 and iCount always
        ' equals the index of the item just added.
        ProviderContact.Items.Add(" ")
        ProviderContact.Items(0).Text = " "

        ' Choosing the placeholder gives a blank department after Trim, so the contact list is
        ' left with only its blank item.
        If Not IsNothing(ProviderDepartment.SelectedItem) And Not Trim(strDepartment) = "" Then

            iCount = 0
            Contact = CreateObject("EasyAccess.biz")

            ' Each level matches either the selected name or NULL, so contacts tied to a broader
            ' level also appear; for example, a contact with only CompanyName and SiteName set is
            ' listed for any department chosen under that company and site.
            oRs = Contact.EAGet("Contact", "ContactID", _
                    "CompanyName = '" & Replace(strCompany, "'", "''") & "' and (BusinessUnitName = '" & Replace(strBusinessUnit, "'", "''") & "' OR BusinessUnitName IS NULL )and (SiteName = '" & Replace(strSite, "'", "''") & "'OR SiteName IS NULL) and (OrganizationName = '" & Replace(strOrganization, "'", "''") & "' OR OrganizationName IS NULL) and (DepartmentName = '" & Replace(strDepartment, "'", "''") & "' OR DepartmentName IS NULL)", _
                    9999, _
                    "ContactID Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                ' Rows with a null ContactID are skipped without advancing iCount; for IDs 5, null
                ' and 7 the list becomes blank, 5, 7, and iCount ends at 2.
                If Not IsDBNull(oRs.Fields("ContactID").Value) Then
                    iCount = iCount + 1
                    ProviderContact.Items.Add(oRs.Fields("ContactID").Value)
                    ProviderContact.Items(iCount).Text = oRs.Fields("ContactID").Value
                End If
                oRs.MoveNext()
            End While
            ' The recordset is closed and the COM object reference dropped once the list is
            ' filled.
            oRs.Close()
            Contact = Nothing


        End If
        ' Focus moves to the contact list, the next choice after department.
        SetFocus(ProviderContact)

Err_Renamed:

    End Sub

    ''' <summary>
    ''' Resets every receiver list below company and reloads each one with entries attached directly
    ''' to the chosen company.
    ''' </summary>
    Private Sub ReceiverCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiverCompany.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoggedIn") Is Nothing Then
            ' Unlike the provider handler, this one abandons the session before redirecting.
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BusinessUnit As Object
        Dim oRs As New Recordset
        Dim strCompany As String
        Dim iCount As Object

        iCount = 0
        strCompany = ReceiverCompany.SelectedItem.Text
        'clear business unit
        ReceiverBusinessUnit.Items.Clear()
        ' A new company invalidates every lower level, so all five dependent lists are reset to
        ' the blank placeholder before any query runs.
        ReceiverBusinessUnit.Items.Add(" ")
        ReceiverBusinessUnit.Items(0).Text = " "
        'clear site
        ReceiverSite.Items.Clear()
        ReceiverSite.Items.Add(" ")
        ReceiverSite.Items(0).Text = " "
        'clear org
        ReceiverOrganization.Items.Clear()
        ReceiverOrganization.Items.Add(" ")
        ReceiverOrganization.Items(0).Text = " "
        'clear department
        ReceiverDepartment.Items.Clear()
        ReceiverDepartment.Items.Add(" ")
        ReceiverDepartment.Items(0).Text = " "
        'clear contact
        ReceiverContact.Items.Clear()
        ReceiverContact.Items.Add(" ")
        ReceiverContact.Items(0).Text = " "

        ' Choosing the blank placeholder skips the business unit, site, organization and
        ' department queries, leaving those lists with only their blank item.
        If Not IsNothing(ReceiverCompany.SelectedItem) And Not Trim(strCompany) = "" Then

            iCount = 0
            BusinessUnit = CreateObject("EasyAccess.biz")

            ' Business units need only the company filter, since they are the level directly under
            ' it.
            oRs = BusinessUnit.EAGet("BusinessUnit", "BusinessUnitName", _
                    "CompanyName = '" & Replace(strCompany, "'", "''") & "'", _
                    9999, _
                    "BusinessUnitName Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("BusinessUnitName").Value) Then
                    iCount = iCount + 1
                    ReceiverBusinessUnit.Items.Add(oRs.Fields("BusinessUnitName").Value)
                    ReceiverBusinessUnit.Items(iCount).Text = oRs.Fields("BusinessUnitName").Value
                End If
                oRs.MoveNext()
            End While
            oRs.Close()
            BusinessUnit = Nothing


            'LOAD SITENAME
            BusinessUnit = CreateObject("EasyAccess.biz")

            ' Only sites with no business unit are offered at this point; organizations and
            ' departments below follow the same rule, requiring every level between them and the
            ' company to be null.
            oRs = BusinessUnit.EAGet("Site", "SiteName", _
                    "CompanyName = '" & Replace(strCompany, "'", "''") & "' AND BusinessUnitName IS NULL", _
                    9999, _
                    "SiteName Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' iCount is reset before each list so it again tracks indexes starting after the
            ' placeholder.
            iCount = 0
            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("SiteName").Value) Then
                    iCount = iCount + 1
                    ReceiverSite.Items.Add(oRs.Fields("SiteName").Value)
                    ReceiverSite.Items(iCount).Text = oRs.Fields("SiteName").Value
                End If
                oRs.MoveNext()
            End While
            oRs.Close()
            BusinessUnit = Nothing

            'LOAD ORGANIZATION
            BusinessUnit = CreateObject("EasyAccess.biz")

            oRs = BusinessUnit.EAGet("Organization", "OrganizationName", _
                    "CompanyName = '" & Replace(strCompany, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL", _
                    9999, _
                    "OrganizationName Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            iCount = 0
            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("OrganizationName").Value) Then
                    iCount = iCount + 1
                    ReceiverOrganization.Items.Add(oRs.Fields("OrganizationName").Value)
                    ReceiverOrganization.Items(iCount).Text = oRs.Fields("OrganizationName").Value
                End If
                oRs.MoveNext()
            End While
            oRs.Close()
            BusinessUnit = Nothing

            'LOAD DEPARTMENT
            BusinessUnit = CreateObject("EasyAccess.biz")

            oRs = BusinessUnit.EAGet("Department", "DepartmentName", _
                    "CompanyName = '" & Replace(strCompany, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL and OrganizationName IS NULL", _
                    9999, _
                    "DepartmentName Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)

            iCount = 0
            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("DepartmentName").Value) Then
                    iCount = iCount + 1
                    ReceiverDepartment.Items.Add(oRs.Fields("DepartmentName").Value)
                    ReceiverDepartment.Items(iCount).Text = oRs.Fields("DepartmentName").Value
                End If
                oRs.MoveNext()
            End While
            oRs.Close()
            BusinessUnit = Nothing

        End If

        'LOAD CONTACT
        BusinessUnit = CreateObject("EasyAccess.biz")

        ' Contact loading sits outside the If, so it runs even when the company is blank; it lists
        ' contacts whose business unit, site, organization and DepartmentID are all null.
        oRs = BusinessUnit.EAGet("Contact", "ContactID", _
                "CompanyName = '" & Replace(strCompany, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL and OrganizationName IS NULL AND DepartmentID IS NULL", _
                9999, _
                "ContactID Asc", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)

        iCount = 0
        If Not oRs.EOF Then oRs.MoveFirst()
        While Not oRs.EOF
            If Not IsDBNull(oRs.Fields("ContactID").Value) Then
                iCount = iCount + 1
                ReceiverContact.Items.Add(oRs.Fields("ContactID").Value)
                ReceiverContact.Items(iCount).Text = oRs.Fields("ContactID").Value
            End If
            oRs.MoveNext()
        End While
        oRs.Close()
        BusinessUnit = Nothing


        ' Focus moves to the business unit list, the next level to choose after company.
        SetFocus(ReceiverBusinessUnit)

Err_Renamed:

    End Sub

End Class
