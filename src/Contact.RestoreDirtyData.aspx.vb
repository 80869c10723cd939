' Restores a contact form after a round trip by copying values saved in Session back into its text
' boxes and lists, then rebuilding five linked drop-downs: company, business unit, site,
' organization and department. Each drop-down below the company is filled from lookups filtered by
' the value now selected in the list above it, so the five blocks must run in that order. Every
' lookup goes through a late-bound EasyAccess.biz object whose EAget call returns an ADODB
' recordset, and all lookups share the single Result2 variable. With tracing off, any runtime
' error jumps to a cleanup step that closes whichever recordset is still open.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Web.Mail
Imports Microsoft.VisualBasic.DateAndTime
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Contact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each saved value is applied only when its Session key exists, so keys that were never set
    ''' leave the control as it was rendered.
    ''' </summary>
    Sub RestoreDirtyData()

        ' With tracing off, an error anywhere below skips every later step and goes straight to
        ' Cleanup. With tracing on, no handler is installed, so the error surfaces to the page.
        If Session("Tracing") = "False" Then On Error GoTo Cleanup

        If IsNothing(Session("ContactDBID")) = False Then
            DBID.Text = Session("ContactDBID")
        End If
        If IsNothing(Session("ContactContactID")) = False Then
            ContactID.Text = Session("ContactContactID")
        End If
        If IsNothing(Session("ContactFirstName")) = False Then
            FirstName.Text = Session("ContactFirstName")
        End If
        If IsNothing(Session("ContactLastName")) = False Then
            LastName.Text = Session("ContactLastName")
        End If
        If IsNothing(Session("ContactEmail")) = False Then
            Email.Text = Session("ContactEmail")
        End If
        If IsNothing(Session("ContactPhone")) = False Then
            Phone.Text = Session("ContactPhone")
        End If
        If IsNothing(Session("ContactPassword")) = False Then
            ' A password-mode TextBox does not render its Text property, so the saved password is
            ' put into the rendered value attribute instead.
            Password.Attributes.Add("value", Session("ContactPassword"))
        End If
        If IsNothing(Session("ContactPager")) = False Then
            Pager.Text = Session("ContactPager")
        End If
        If IsNothing(Session("ContactFax")) = False Then
            Fax.Text = Session("ContactFax")
        End If
        If IsNothing(Session("ContactTitle")) = False Then
            Title.Text = Session("ContactTitle")
        End If
        If IsNothing(Session("ContactRole")) = False Then
            Role.Text = Session("ContactRole")
        End If
        If IsNothing(Session("ContactComment")) = False Then
            Notes.Text = Session("ContactComment")
        End If
        If IsNothing(Session("ContactWorkstation")) = False Then
            Workstation.Text = Session("ContactWorkstation")
        End If
        If IsNothing(Session("ContactSLA")) = False Then
            ' FindByText returns Nothing when no item carries the saved text, and IndexOf(Nothing)
            ' gives -1, which leaves the list with no selection rather than raising an error.
            DefaultLanguage.SelectedIndex = DefaultLanguage.Items.IndexOf(DefaultLanguage.Items.FindByText(Session("ContactSLA")))
        End If
        If IsNothing(Session("ContactAddress")) = False Then
            Address.Text = Session("ContactAddress")
        End If
        If IsNothing(Session("ContactCity")) = False Then
            City.Text = Session("ContactCity")
        End If
        If IsNothing(Session("ContactState")) = False Then
            ' Selection is matched on the item's visible text, not its value, just as for
            ' DefaultLanguage above.
            State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("ContactState")))
        End If
        If IsNothing(Session("ContactCountry")) = False Then
            Country.Text = Session("ContactCountry")
        End If
        If IsNothing(Session("ContactZip")) = False Then
            ZIP.Text = Session("ContactZip")
        End If
        If IsNothing(Session("ContactStartDate")) = False Then
            StartDate.Text = Session("ContactStartDate")
        End If
        If IsNothing(Session("ContactEndDate")) = False Then
            EndDate.Text = Session("ContactEndDate")
        End If
        If IsNothing(Session("ContactExpiryDate")) = False Then
            ExpiryDate.Text = Session("ContactExpiryDate")
        End If
        If IsNothing(Session("ContactRenewalDate")) = False Then
            RenewalDate.Text = Session("ContactRenewalDate")
        End If

        ' objvar holds the late-bound business object (Option Strict Off allows this). Result2 is
        ' reused for every lookup, and Cleanup checks only this one variable.
        Dim objvar As Object = Nothing
        Dim Result1 As New ADODB.Recordset
        Dim Result2 As New ADODB.Recordset                   ' used to hold values devted to a drop down

        ' Company block: the list is rebuilt only when the saved name differs from the text now
        ' selected. The comparison here is untrimmed, unlike the later levels.
        If IsNothing(Session("ContactCompanyDropDownName")) = False Then
            If Session("ContactCompanyDropDownName") <> CompanyDropDown.SelectedItem.Text Then
                CompanyDropDown.Items.Clear()
                If IsNothing(Session("ContactCompanyDropDownID")) = False Then
                    ' The saved company is added first, ahead of the blank entry. A drop-down with
                    ' no explicit selection reports its first item as selected, so the child
                    ' levels below read this item as the current company.
                    CompanyDropDown.Items.Add(New ListItem(Session("ContactCompanyDropDownName"), Session("ContactCompanyDropDownID")))
                End If
                ' The blank entry with value 0 stands for "no company", and the child filters
                ' below test for it through 0 or an empty text.
                CompanyDropDown.Items.Add(New ListItem("", 0))
                objvar = CreateObject("EasyAccess.biz")
                ' Fetches every company, with the filter 1=1 and the rows sorted by CompanyName.
                ' The call passes the table, columns, filter, 99999, sort column, and the caller's
                ' login type, login ID and session ID.
                Result2 = objvar.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Result2.EOF = False Then
                    While Result2.EOF = False
                        CompanyDropDown.Items.Add(New ListItem(Result2.Fields("CompanyName").Value, Result2.Fields("CompanyID").Value))
                        Result2.MoveNext()
                    End While
                End If
                ' Closing here keeps Result2 in the closed state, so Cleanup has nothing to do
                ' after a normal run.
                Result2.Close()
                objvar = Nothing
            End If
        End If

        If IsNothing(Session("ContactBusinessUnitDropDownName")) = False Then
            ' Unlike the company block, a blank saved name also forces a rebuild. For example, a
            ' saved name of "  " trims to "", so the list is rebuilt even when the current
            ' selection is also blank.
            If ((Not (Trim(Session("ContactBusinessUnitDropDownName")) = Trim(BusinessUnitDropdown.SelectedItem.Text))) Or (Trim(Session("ContactBusinessUnitDropDownName")) = "")) Then
                BusinessUnitDropdown.Items.Clear()
                If IsNothing(Session("ContactBusinessUnitDropDownID")) = False Then
                    BusinessUnitDropdown.Items.Add(New ListItem(Session("ContactBusinessUnitDropDownName"), Session("ContactBusinessUnitDropDownID")))
                End If
                BusinessUnitDropdown.Items.Add(New ListItem("", 0))
                If IsNothing(CompanyDropDown.SelectedItem) = False Then
                    ' The selected company value is concatenated straight into the filter text.
                    ' This check keeps a non-numeric value out of it: value 12 gives "CompanyID =
                    ' 12".
                    If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                        objvar = CreateObject("EasyAccess.biz")
                        Result2 = objvar.EAget("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Result2.EOF = False Then
                            While Result2.EOF = False
                                ' Rows whose name or ID is DBNull are skipped, so every list item
                                ' has both text and value.
                                If (Not IsDBNull(Result2.Fields("BusinessUnitName").Value)) And (Not IsDBNull(Result2.Fields("BusinessUnitID").Value)) Then
                                    BusinessUnitDropdown.Items.Add(New ListItem(Result2.Fields("BusinessUnitName").Value, Result2.Fields("BusinessUnitID").Value))
                                End If
                                Result2.MoveNext()
                            End While
                        End If
                        Result2.Close()
                        objvar = Nothing
                    End If
                End If

                ' When the selected company is the blank entry, business units with no company
                ' (CompanyID 0 or null) are appended after any already loaded.
                If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                    objvar = CreateObject("EasyAccess.biz")
                    Result2 = objvar.EAget("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Result2.EOF = False Then
                        While Result2.EOF = False
                            If (Not IsDBNull(Result2.Fields("BusinessUnitName").Value)) And (Not IsDBNull(Result2.Fields("BusinessUnitID").Value)) Then
                                BusinessUnitDropdown.Items.Add(New ListItem(Result2.Fields("BusinessUnitName").Value, Result2.Fields("BusinessUnitID").Value))
                            End If
                            Result2.MoveNext()
                        End While
                    End If
                    Result2.Close()
                    objvar = Nothing
                End If

            End If
        End If

        If IsNothing(Session("ContactSiteDropDownName")) = False Then
            ' Site block: same rebuild rule as business units, with the first lookup filtered by
            ' the selected business unit's value.
            If ((Not (Trim(Session("ContactSiteDropDownName")) = Trim(SiteDropDown.SelectedItem.Text))) Or (Trim(Session("ContactSiteDropDownName")) = "")) Then
                SiteDropDown.Items.Clear()
                If IsNothing(Session("ContactSiteDropDownID")) = False Then
                    SiteDropDown.Items.Add(New ListItem(Session("ContactSiteDropDownName"), Session("ContactSiteDropDownID")))
                End If
                SiteDropDown.Items.Add(New ListItem("", 0))
                If IsNothing(BusinessUnitDropdown.SelectedItem) = False Then
                    If IsNumeric(BusinessUnitDropdown.SelectedItem.Value) Then
                        objvar = CreateObject("EasyAccess.biz")
                        Result2 = objvar.EAget("Site", "SiteID, SiteName", "BusinessUnitID = " & Trim(BusinessUnitDropdown.SelectedItem.Value), 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Result2.EOF = False Then
                            While Result2.EOF = False
                                If (Not IsDBNull(Result2.Fields("SiteName").Value)) And (Not IsDBNull(Result2.Fields("SiteID").Value)) Then
                                    SiteDropDown.Items.Add(New ListItem(Result2.Fields("SiteName").Value, Result2.Fields("SiteID").Value))
                                End If
                                Result2.MoveNext()
                            End While
                        End If
                        Result2.Close()
                        objvar = Nothing
                    End If
                End If
                ' When a company is selected but the business unit value is 0, the site list built
                ' above is discarded. It is rebuilt with the sites of that company that have no
                ' business unit. For example, company 12 with business unit 0 gives "(CompanyID =
                ' 12) and (BusinessUnitID = 0 or BusinessUnitID Is Null)".
                If IsNothing(CompanyDropDown.SelectedItem) = False Then
                    If IsNumeric(CompanyDropDown.SelectedItem.Value) = True Then
                        If IsNothing(BusinessUnitDropdown.SelectedItem) = False Then
                            If IsNumeric(BusinessUnitDropdown.SelectedItem.Value) = True Then
                                If BusinessUnitDropdown.SelectedItem.Value = 0 Then
                                    SiteDropDown.Items.Clear()
                                    If IsNothing(Session("ContactSiteDropDownID")) = False Then
                                        SiteDropDown.Items.Add(New ListItem(Session("ContactSiteDropDownName"), Session("ContactSiteDropDownID")))
                                    End If
                                    SiteDropDown.Items.Add(New ListItem("", 0))
                                    objvar = CreateObject("EasyAccess.biz")
                                    ' Unlike the other filters, the company value is not trimmed
                                    ' here. It was already checked as numeric above.
                                    Result2 = objvar.EAget("Site", "SiteID, SiteName", "(CompanyID = " & CompanyDropDown.SelectedItem.Value & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                                    If Result2.EOF = False Then
                                        While Result2.EOF = False
                                            If (Not IsDBNull(Result2.Fields("SiteName").Value)) And (Not IsDBNull(Result2.Fields("SiteID").Value)) Then
                                                SiteDropDown.Items.Add(New ListItem(Result2.Fields("SiteName").Value, Result2.Fields("SiteID").Value))
                                            End If
                                            Result2.MoveNext()
                                        End While
                                    End If
                                    Result2.Close()
                                    objvar = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
                ' When both parents are blank, sites that belong to no company and no business
                ' unit are appended.
                If (Trim(BusinessUnitDropdown.SelectedItem.Text) = "") And (Trim(CompanyDropDown.SelectedItem.Text) = "") Then
                    objvar = CreateObject("EasyAccess.biz")
                    Result2 = objvar.EAget("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Result2.EOF = False Then
                        While Result2.EOF = False
                            If (Not IsDBNull(Result2.Fields("SiteName").Value)) And (Not IsDBNull(Result2.Fields("SiteID").Value)) Then
                                SiteDropDown.Items.Add(New ListItem(Result2.Fields("SiteName").Value, Result2.Fields("SiteID").Value))
                            End If
                            Result2.MoveNext()
                        End While
                    End If
                    Result2.Close()
                    objvar = Nothing
                End If
            End If
        End If

        If IsNothing(Session("ContactOrganizationDropDownName")) = False Then
            ' Organization block: same rebuild rule, with the first lookup filtered by the
            ' selected site.
            If ((Not (Trim(Session("ContactOrganizationDropDownName")) = Trim(OrganizationDropDown.SelectedItem.Text))) Or (Trim(Session("ContactOrganizationDropDownName")) = "")) Then
                OrganizationDropDown.Items.Clear()
                If IsNothing(Session("ContactOrganizationDropDownID")) = False Then
                    OrganizationDropDown.Items.Add(New ListItem(Session("ContactOrganizationDropDownName"), Session("ContactOrganizationDropDownID")))
                End If
                OrganizationDropDown.Items.Add(New ListItem("", 0))
                If IsNothing(SiteDropDown.SelectedItem) = False Then
                    If IsNumeric(SiteDropDown.SelectedItem.Value) Then
                        objvar = CreateObject("EasyAccess.biz")
                        Result2 = objvar.EAget("Organization", "OrganizationID, OrganizationName", "SiteID = " & Trim(SiteDropDown.SelectedItem.Value), 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Result2.EOF = False Then
                            While Result2.EOF = False
                                If (Not IsDBNull(Result2.Fields("OrganizationName").Value)) And (Not IsDBNull(Result2.Fields("OrganizationID").Value)) Then
                                    OrganizationDropDown.Items.Add(New ListItem(Result2.Fields("OrganizationName").Value, Result2.Fields("OrganizationID").Value))
                                End If
                                Result2.MoveNext()
                            End While
                        End If
                        Result2.Close()
                        objvar = Nothing
                    End If
                End If
                ' When company, business unit and site are all blank, organizations attached to
                ' none of them are appended.
                If (Trim(BusinessUnitDropdown.SelectedItem.Text) = "") And (Trim(CompanyDropDown.SelectedItem.Text) = "") And (Trim(SiteDropDown.SelectedItem.Text) = "") Then
                    objvar = CreateObject("EasyAccess.biz")
                    Result2 = objvar.EAget("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Result2.EOF = False Then
                        While Result2.EOF = False
                            If (Not IsDBNull(Result2.Fields("OrganizationName").Value)) And (Not IsDBNull(Result2.Fields("OrganizationID").Value)) Then
                                OrganizationDropDown.Items.Add(New ListItem(Result2.Fields("OrganizationName").Value, Result2.Fields("OrganizationID").Value))
                            End If
                            Result2.MoveNext()
                        End While
                    End If
                    Result2.Close()
                    objvar = Nothing
                End If
                ' Worked case: company 12, business unit 0 and site 0 make the condition true, so
                ' the list is reduced to the blank entry alone. Company 12, business unit 5 and
                ' site 3 leave the loaded organizations in place.
                If (((BusinessUnitDropdown.SelectedItem.Value = 0) Or (CompanyDropDown.SelectedItem.Value <> 0)) And (SiteDropDown.SelectedItem.Value = 0)) Then                  'prevents accidental re-enablement of the location for dropdown
                    OrganizationDropDown.Items.Clear()
                    OrganizationDropDown.Items.Add(New ListItem("", 0))
                End If
            End If
        End If


        If IsNothing(Session("ContactDepartmentDropDownName")) = False Then
            ' Department block: same rebuild rule, with the first lookup filtered by the selected
            ' organization.
            If ((Not (Trim(Session("ContactDepartmentDropDownName")) = Trim(DepartmentDropDown.SelectedItem.Text))) Or (Trim(Session("ContactDepartmentDropDownName")) = "")) Then
                DepartmentDropDown.Items.Clear()
                If IsNothing(Session("ContactDepartmentDropDownID")) = False Then
                    DepartmentDropDown.Items.Add(New ListItem(Session("ContactDepartmentDropDownName"), Session("ContactDepartmentDropDownID")))
                End If
                DepartmentDropDown.Items.Add(New ListItem("", 0))
                If IsNothing(OrganizationDropDown.SelectedItem) = False Then
                    If IsNumeric(OrganizationDropDown.SelectedItem.Value) Then
                        objvar = CreateObject("EasyAccess.biz")
                        Result2 = objvar.EAget("Department", "DepartmentID, DepartmentName", "OrganizationID = " & Trim(OrganizationDropDown.SelectedItem.Value), 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Result2.EOF = False Then
                            While Result2.EOF = False
                                If (Not IsDBNull(Result2.Fields("DepartmentName").Value)) And (Not IsDBNull(Result2.Fields("DepartmentID").Value)) Then
                                    DepartmentDropDown.Items.Add(New ListItem(Result2.Fields("DepartmentName").Value, Result2.Fields("DepartmentID").Value))
                                End If
                                Result2.MoveNext()
                            End While
                        End If
                        Result2.Close()
                        objvar = Nothing
                    End If
                End If
                ' When all four parents are blank, departments attached to none of them are
                ' appended.
                If (Trim(BusinessUnitDropdown.SelectedItem.Text) = "") And (Trim(CompanyDropDown.SelectedItem.Text) = "") And (Trim(SiteDropDown.SelectedItem.Text) = "") And (Trim(OrganizationDropDown.SelectedItem.Text) = "") Then
                    objvar = CreateObject("EasyAccess.biz")
                    Result2 = objvar.EAget("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Result2.EOF = False Then
                        While Result2.EOF = False
                            If (Not IsDBNull(Result2.Fields("DepartmentName").Value)) And (Not IsDBNull(Result2.Fields("DepartmentID").Value)) Then
                                DepartmentDropDown.Items.Add(New ListItem(Result2.Fields("DepartmentName").Value, Result2.Fields("DepartmentID").Value))
                            End If
                            Result2.MoveNext()
                        End While
                    End If
                    Result2.Close()
                    objvar = Nothing
                End If
                ' If any of company, business unit or site is non-zero while organization is 0,
                ' only the blank entry is kept. For example, site 3 with organization 0 clears the
                ' list. When all four values are 0, the unassigned departments loaded above
                ' remain.
                If ((((CompanyDropDown.SelectedItem.Value <> 0) Or (BusinessUnitDropdown.SelectedItem.Value <> 0) Or (SiteDropDown.SelectedItem.Value <> 0))) And (OrganizationDropDown.SelectedItem.Value = 0)) Then
                    DepartmentDropDown.Items.Clear()
                    DepartmentDropDown.Items.Add(New ListItem("", 0))
                End If
            End If
        End If

' Reached both after a normal finish and through On Error GoTo when tracing is off.
Cleanup:
        If IsNothing(Result2) = False Then
            ' Closes Result2 only if it is still open, as it is when an error stopped a lookup
            ' mid-loop. After a normal run every lookup has already closed it, so nothing happens
            ' here.
            If Result2.State <> ADODB.ObjectStateEnum.adStateClosed Then Result2.Close()
        End If

    End Sub


End Class
