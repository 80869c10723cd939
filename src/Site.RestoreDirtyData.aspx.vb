' Restores the Site page's inputs from values saved in Session and fills the company and business
' unit dropdowns through EasyAccess.biz queries. RestoreDirtyData copies each saved Site* value
' into its control. It then rebuilds the company list and the business unit list only when the
' saved names differ from what is already shown. The business unit list depends on the company
' dropdown's selected item, so the company list is filled first.
' CompanyDropDown_SelectedIndexChanged refills the business unit list whenever the user picks
' another company.
Imports System.Web.UI.WebControls
Partial Public Class Site
    Inherits System.Web.UI.Page

    Sub RestoreDirtyData()
        ' Errors are trapped only when tracing is "False". A trapped error jumps to the silent
        ' exit at the end, so every field after the failing line stays unrestored. With tracing
        ' on, the error reaches the caller instead.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        If Not IsNothing(Session("SiteDBID")) Then DBID.Text = Session("SiteDBID")
        If Not IsNothing(Session("SiteSiteName")) Then Name.Text = Session("SiteSiteName")
        If Not IsNothing(Session("SiteAttributeValue")) Then AttributeValue.Text = Session("SiteAttributeValue")
        ' This rewrites the label of whatever item is currently selected rather than choosing an
        ' item. If the list has no selection, SelectedItem is Nothing and the line raises an
        ' error.
        If Not IsNothing(Session("SiteAttributesList")) Then AttributesList.SelectedItem.Text = Session("SiteAttributesList")
        If Not IsNothing(Session("SiteAttribute")) Then Attribute.Text = Session("SiteAttribute")
        If Not IsNothing(Session("SiteValuesList")) Then ValuesList.SelectedItem.Text = Session("SiteValuesList")
        If Not IsNothing(Session("SiteJournalEntry")) Then JournalEntry.Text = Session("SiteJournalEntry")
        ' Name and ID are restored only as a pair. Index 0 is forced first so that the saved text
        ' and value overwrite the first entry, which is then the one shown.
        If Not IsNothing(Session("SiteOrganizationsDropDownName")) And Not IsNothing(Session("SiteOrganizationsDropDownID")) Then
            OrganizationDropDown.SelectedIndex = 0
            OrganizationDropDown.SelectedItem.Text = Session("SiteOrganizationsDropDownName")
            OrganizationDropDown.SelectedItem.Value = Session("SiteOrganizationsDropDownID")
        End If
        If Not IsNothing(Session("SiteDepartmentDropDownName")) And Not IsNothing(Session("SiteDepartmentDropDownID")) Then
            DepartmentDropDown.SelectedIndex = 0
            DepartmentDropDown.SelectedItem.Text = Session("SiteDepartmentDropDownName")
            DepartmentDropDown.SelectedItem.Value = Session("SiteDepartmentDropDownID")
        End If
        'autopopulate fields with Companies in cases where a sales agent creates a new Company, Site, or Associate from the Service Desk.
        'Do not pull in Company address, city, etc info as the info in the Company table may not be up to date.
        If Not IsNothing(Session("SiteAddress")) Then Address.Text = Session("SiteAddress")
        If Not IsNothing(Session("SiteCity")) Then City.Text = Session("SiteCity")
        ' The entry with the saved text is selected, so its value matches what is shown.
        If Not IsNothing(Session("SiteState")) Then State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("SiteState")))
        If Not IsNothing(Session("SiteCountry")) Then Country.Text = Session("SiteCountry")
        If Not IsNothing(Session("SiteZip")) Then Zip.Text = Session("SiteZip")
        If Not IsNothing(Session("SitePhone")) Then Phone.Text = Session("SitePhone")
        If Not IsNothing(Session("SiteFax")) Then Fax.Text = Session("SiteFax")
        ' The colon keeps both statements inside the single-line If, so index 0 is selected and
        ' relabelled only when a saved status exists.
        If Not IsNothing(Session("SiteStatus")) Then Status.SelectedIndex = 0 : Status.SelectedItem.Text = Session("SiteStatus")
        If Not IsNothing(Session("SiteSLA")) Then SLA.SelectedIndex = 0 : SLA.SelectedItem.Text = Session("SiteSLA")
        If Not IsNothing(Session("SiteComment")) Then Comment.Text = Session("SiteComment")
        If Not IsNothing(Session("SiteStartDate")) Then StartDate.Text = Session("SiteStartDate")
        If Not IsNothing(Session("SiteEndDate")) Then EndDate.Text = Session("SiteEndDate")
        If Not IsNothing(Session("SiteExpiryDate")) Then ExpiryDate.Text = Session("SiteExpiryDate")
        If Not IsNothing(Session("SiteRenewalDate")) Then RenewalDate.Text = Session("SiteRenewalDate")

        Dim ilocalObjectEA As Object
        Dim objRS As ADODB.Recordset
        objRS = New ADODB.Recordset
        Dim objRSTemp As ADODB.Recordset
        objRSTemp = New ADODB.Recordset
        If Not IsNothing(Session("SiteCompanyDropDownName")) Then
            'Only populate Company dropdown if it has not already been done.
            If Session("SiteCompanyDropDownName") <> CompanyDropDown.SelectedItem.Text Or Trim(Session("SiteCompanyDropDownName")) = "" Then
                CompanyDropDown.Items.Clear()
                If Not IsNothing(Session("SiteCompanyDropDownID")) Then
                    ' The saved company is added first, so it is the entry selected by default
                    ' after the list is cleared. The blank entry with value 0 follows, then every
                    ' company.
                    CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(Session("SiteCompanyDropDownName"), Session("SiteCompanyDropDownID")))
                End If
                CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem("", 0))

                ilocalObjectEA = CreateObject("EasyAccess.biz")
                ' The "1=1" filter matches all companies, ordered by name.
                objRSTemp = ilocalObjectEA.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The recordset is walked until EOF, adding one item per row with the name as text
                ' and the ID as value.
                If objRSTemp.EOF = False Then
                    Do While objRSTemp.EOF = False
                        CompanyDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(objRSTemp.Fields("CompanyName").Value, objRSTemp.Fields("CompanyID").Value))
                        objRSTemp.MoveNext()
                    Loop
                End If ' End if not EOF
                ' The recordset is closed and the component reference released before the business
                ' unit step opens its own.
                objRSTemp.Close()
                ilocalObjectEA = Nothing
            End If ' End if not same data condition
        End If 'End Isnothing Session("SiteCompanyDropDownName") condition


        'Only populate BusinessUnit dropdown if it has not already been done.
        If Not IsNothing(Session("SiteBusinessUnitDropDownName")) Then
            ' Unlike the company check, both names are trimmed here, so differences only in
            ' surrounding spaces do not force a rebuild.
            If Trim(Session("SiteBusinessUnitDropDownName")) <> Trim(BusinessUnitDropDown.SelectedItem.Text) Or Trim(Session("SiteBusinessUnitDropDownName")) = "" Then
                BusinessUnitDropDown.Items.Clear()
                If Not IsNothing(Session("SiteBusinessUnitDropDownID")) Then
                    BusinessUnitDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(Session("SiteBusinessUnitDropDownName"), Session("SiteBusinessUnitDropDownID")))
                End If
                ' The blank entry with value 0 goes second, after the saved business unit when one
                ' exists.
                BusinessUnitDropDown.Items.Add(New System.Web.UI.WebControls.ListItem("", 0))

                If Not IsNothing(CompanyDropDown.SelectedItem) Then
                    'populate business unit drop down with business units associated to "saved" company - not company name in drop down
                    If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                        ilocalObjectEA = CreateObject("EasyAccess.biz")
                        objRSTemp = ilocalObjectEA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & CDbl(Trim(CompanyDropDown.SelectedItem.Value)).ToString(System.Globalization.CultureInfo.InvariantCulture), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If objRSTemp.EOF = False Then
                            Do While objRSTemp.EOF = False
                                ' Rows with a null name or null ID are skipped, so each added item
                                ' has both text and value.
                                If Not IsDBNull(objRSTemp.Fields("BusinessUnitName").Value) And Not IsDBNull(objRSTemp.Fields("BusinessUnitID").Value) Then
                                    BusinessUnitDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(objRSTemp.Fields("BusinessUnitName").Value, objRSTemp.Fields("BusinessUnitID").Value))
                                End If
                                objRSTemp.MoveNext()
                            Loop
                        End If 'End if not EOF
                        objRSTemp.Close()
                        ilocalObjectEA = Nothing
                    End If ' End if is numeric
                End If 'End if selected item is not nothing condition

                ' This branch runs for a company entry with a nonzero ID but blank text. For
                ' example, a saved ID of 7 with a blank saved name makes the first entry text ""
                ' with value 7. That entry is selected, so business units without a company are
                ' appended to the list.
                If CDbl(CompanyDropDown.SelectedItem.Value) <> 0 AndAlso Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                    'get business unit which don't have a company - for sales agent creating a Site from the Service Desk window
                    ilocalObjectEA = CreateObject("EasyAccess.biz")
                    objRSTemp = ilocalObjectEA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If objRSTemp.EOF = False Then
                        Do While objRSTemp.EOF = False
                            If Not IsDBNull(objRSTemp.Fields("BusinessUnitName").Value) And Not IsDBNull(objRSTemp.Fields("BusinessUnitID").Value) Then
                                BusinessUnitDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(objRSTemp.Fields("BusinessUnitName").Value, objRSTemp.Fields("BusinessUnitID").Value))
                            End If
                            objRSTemp.MoveNext()
                        Loop
                    End If 'End if not EOF
                    objRSTemp.Close()
                    ilocalObjectEA = Nothing
                End If ' End if companyID <> 0 condition
            End If 'End if not same data condition
        End If
        ' The normal path leaves here, so the handler label below is reached only through a
        ' trapped error.
        Exit Sub
Error_Handler:
        ' Trapped errors end the method without any message.
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rebuilds the business unit list for the newly chosen company. A blank company name loads
    ''' units that have no company. A named company with a nonzero ID loads its own units. A named
    ''' entry with value 0 leaves the list unchanged.
    ''' </summary>
    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        ' A missing logged-in flag is treated as an expired session and sends the browser to the
        ' login page.
        If Session("LoggedIn") Is Nothing Then ' redirect to default page
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim iRowcount, ilocalObjectEA As Object, cQuery As String
        Dim objRSTemp As ADODB.Recordset
        objRSTemp = New ADODB.Recordset

        iRowcount = 0
        'autofill Business Unit drop down
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then 'sales agent needs to be able to select BU even if Co not known
                BusinessUnitDropDown.Items.Clear()
                'when we get BU drop down, set some fields to blank
                BusinessUnitDropDown.Items.Add(" ")
                BusinessUnitDropDown.Items(0).Text = " "
                BusinessUnitDropDown.Items(0).Value = 0
                iRowcount = 0
                ilocalObjectEA = CreateObject("EasyAccess.biz")
                ' The blank filter accepts units whose CompanyID is 0 or null, sorted by name in
                ' ascending order.
                objRSTemp = ilocalObjectEA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objRSTemp.EOF = False Then
                    objRSTemp.MoveFirst()
                    Do While objRSTemp.EOF = False
                        ' Only rows with a null name are skipped here, and iRowcount advances only
                        ' for added rows so that it stays equal to the last item's index.
                        If Not IsDBNull(objRSTemp.Fields("BusinessUnitName").Value) Then
                            iRowcount += 1
                            ' Items.Add with a string sets both text and value to the name. The
                            ' next two lines then put the ID in as the value.
                            BusinessUnitDropDown.Items.Add(objRSTemp.Fields("BusinessUnitName").Value)
                            BusinessUnitDropDown.Items(iRowcount).Text = objRSTemp.Fields("BusinessUnitName").Value
                            BusinessUnitDropDown.Items(iRowcount).Value = objRSTemp.Fields("BusinessUnitID").Value
                        End If
                        objRSTemp.MoveNext()
                    Loop
                End If ' End if not EOF
                ' The recordset is closed inside the branch that opened it.
                objRSTemp.Close()
                ilocalObjectEA = Nothing
            End If ' End if company name = "" condition
        End If 'End if IsNothing(CompanyDropdown.SelectedItem)

        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            If Trim(CompanyDropDown.SelectedItem.Text) <> "" Then

                ' Value 0 marks the blank entry, so choosing it skips the reload.
                If CDbl(CompanyDropDown.SelectedItem.Value) <> 0 Then
                    cQuery = ""
                    BusinessUnitDropDown.Items.Clear()
                    'when we get BU drop down, set some fields to blank
                    BusinessUnitDropDown.Items.Add(" ")
                    BusinessUnitDropDown.Items(0).Text = " "
                    BusinessUnitDropDown.Items(0).Value = 0
                    iRowcount = 0
                    ilocalObjectEA = CreateObject("EasyAccess.biz")
                    ' The ID is formatted with the invariant culture so the filter text has a dot
                    ' separator, matching the query in RestoreDirtyData.
                    objRSTemp = ilocalObjectEA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & CDbl(CompanyDropDown.SelectedItem.Value).ToString(System.Globalization.CultureInfo.InvariantCulture), 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' MoveFirst is only called after EOF is checked, so an empty result never
                    ' moves the cursor.
                    If objRSTemp.EOF = False Then
                        objRSTemp.MoveFirst()
                        Do While objRSTemp.EOF = False
                            If Not IsDBNull(objRSTemp.Fields("BusinessUnitName").Value) Then
                                iRowcount += 1
                                BusinessUnitDropDown.Items.Add(objRSTemp.Fields("BusinessUnitName").Value)
                                BusinessUnitDropDown.Items(iRowcount).Text = objRSTemp.Fields("BusinessUnitName").Value
                                BusinessUnitDropDown.Items(iRowcount).Value = objRSTemp.Fields("BusinessUnitID").Value
                            End If
                            objRSTemp.MoveNext()
                        Loop
                    End If ' End if not EOF
                    ' The recordset is closed and the reference released within the same branch
                    ' that created them.
                    objRSTemp.Close()
                    ilocalObjectEA = Nothing
                End If 'end if companydropdown selecteditem.value<>0 condition
            End If ' End if company name <> "" condition
        End If 'End if IsNothing(CompanyDropdown.SelectedItem)

        ' Normal completion skips the handler label.
        Exit Sub

Error_Handler:
        ' A trapped error leaves the business unit list as far as it was built.
        Exit Sub
    End Sub

End Class
