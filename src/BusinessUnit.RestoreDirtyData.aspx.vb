' Copies values saved in session state back into the BusinessUnit page's text boxes and list
' controls. Each control is filled only when its session key is set, so controls with no saved
' value keep what they already show. Text boxes take the saved string directly. Most drop-downs
' instead select their first item and overwrite that item's text, and sometimes its value, with
' the saved name and ID.
Imports System.Web.UI.WebControls

Partial Class BusinessUnit
    Inherits System.Web.UI.Page

    Public Sub RestoreDirtyData()
        ' Error trapping is on only when the flag equals "False". A missing flag compares as an
        ' empty string, so errors then propagate to the caller. When trapping is on, the first
        ' runtime error jumps to the label at the end and skips every later restore. Fields
        ' restored before the error keep their values.
        If Session("Tracing") = "False" Then On Error GoTo Err_Trapping

        If Not IsNothing(Session("BusinessUnitDBID")) Then
            DBID.Text = Session("BusinessUnitDBID")
        End If
        If Not IsNothing(Session("BusinessUnitAttributeValue")) Then
            AttributeValue.Text = Session("BusinessUnitAttributeValue")
        End If
        If Not IsNothing(Session("BusinessUnitAttributesList")) Then
            ' Selects the item whose text matches the saved value. The selection is cleared when
            ' no item matches.
            AttributesList.SelectedIndex = AttributesList.Items.IndexOf(AttributesList.Items.FindByText(Session("BusinessUnitAttributesList")))
        End If
        If Not IsNothing(Session("BusinessUnitAttribute")) Then
            Attribute.Text = Session("BusinessUnitAttribute")
        End If
        If Not IsNothing(Session("BusinessUnitValuesList")) Then
            ' This renames the currently selected item rather than choosing a matching one. If
            ' nothing is selected, SelectedItem is Nothing and the assignment raises an error.
            ValuesList.SelectedItem.Text = Session("BusinessUnitValuesList")
        End If
        If Not IsNothing(Session("BusinessUnitJournalEntry")) Then
            JournalEntry.Text = Session("BusinessUnitJournalEntry")
        End If
        If Not IsNothing(Session("BusinessUnitBusinessUnitName")) Then
            Name.Text = Session("BusinessUnitBusinessUnitName")
        End If
        If Not IsNothing(Session("BusinessUnitAddress")) Then
            Address.Text = Session("BusinessUnitAddress")
        End If
        If Not IsNothing(Session("BusinessUnitCity")) Then
            City.Text = Session("BusinessUnitCity")
        End If
        If Not IsNothing(Session("BusinessUnitCountry")) Then
            Country.Text = Session("BusinessUnitCountry")
        End If
        If Not IsNothing(Session("BusinessUnitZip")) Then
            Zip.Text = Session("BusinessUnitZip")
        End If
        If Not IsNothing(Session("BusinessUnitPhone")) Then
            Phone.Text = Session("BusinessUnitPhone")
        End If
        If Not IsNothing(Session("BusinessUnitFax")) Then
            Fax.Text = Session("BusinessUnitFax")
        End If
        If Not IsNothing(Session("BusinessUnitWebsite")) Then
            Website.Text = Session("BusinessUnitWebsite")
        End If
        If Not IsNothing(Session("BusinessUnitVendor")) Then
            Vendor.Text = Session("BusinessUnitVendor")
        End If
        If Not IsNothing(Session("BusinessUnitComment")) Then
            Comment.Text = Session("BusinessUnitComment")
        End If
        ' Only the ID key is tested, but the name key is read as well. The first item is selected
        ' and its text and value are replaced, so the list's own first entry is overwritten rather
        ' than searched.
        If Not IsNothing(Session("BusinessUnitCompanyDropDownID")) Then
            ' With no items there is no first item to rewrite, so the following line raises an
            ' error.
            CompanyDropDown.SelectedIndex = 0
            CompanyDropDown.SelectedItem.Text = Session("BusinessUnitCompanyDropDownName")
            CompanyDropDown.SelectedItem.Value = Session("BusinessUnitCompanyDropDownID")
        End If
        If Not IsNothing(Session("BusinessUnitSitesDropDownName")) Then
            ' After index 0 is selected, Items(0) is the selected item. Only its text is restored,
            ' and its value stays unchanged.
            SiteDropDown.SelectedIndex = 0
            SiteDropDown.Items(0).Text = Session("BusinessUnitSitesDropDownName")
        End If
        If Not IsNothing(Session("BusinessUnitOrganizationsDropDownID")) Then
            OrganizationDropDown.SelectedIndex = 0
            OrganizationDropDown.SelectedItem.Text = Session("BusinessUnitOrganizationsDropDownName")
            OrganizationDropDown.SelectedItem.Value = Session("BusinessUnitOrganizationsDropDownID")
        End If
        If Not IsNothing(Session("BusinessUnitDepartmentDropDownID")) Then
            DepartmentDropDown.SelectedIndex = 0
            DepartmentDropDown.SelectedItem.Text = Session("BusinessUnitDepartmentDropDownName")
            DepartmentDropDown.SelectedItem.Value = Session("BusinessUnitDepartmentDropDownID")
        End If
        ' Only the display text is restored here. The item keeps its original value, and the same
        ' holds for Status, Category, Connectivity and SLA below.
        If Not IsNothing(Session("BusinessUnitContactDropDown")) Then
            ContactDropDown.SelectedIndex = 0
            ContactDropDown.SelectedItem.Text = Session("BusinessUnitContactDropDown")
        End If
        If Not IsNothing(Session("BusinessUnitState")) Then
            ' The saved text must exactly match an item already in the State list, or the
            ' selection is cleared.
            State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("BusinessUnitState")))
        End If
        If Not IsNothing(Session("BusinessUnitStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("BusinessUnitStatus")
        End If
        If Not IsNothing(Session("BusinessUnitCategory")) Then
            Category.SelectedIndex = 0
            Category.SelectedItem.Text = Session("BusinessUnitCategory")
        End If
        If Not IsNothing(Session("BusinessUnitConnectivity")) Then
            Connectivity.SelectedIndex = 0
            Connectivity.SelectedItem.Text = Session("BusinessUnitConnectivity")
        End If
        If Not IsNothing(Session("BusinessUnitSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("BusinessUnitSLA")
        End If
        ' Dates are restored as the raw strings that were saved, without parsing, so their format
        ' is whatever was stored.
        If Not IsNothing(Session("BusinessUnitStartDate")) Then
            StartDate.Text = Session("BusinessUnitStartDate")
        End If
        If Not IsNothing(Session("BusinessUnitEndDate")) Then
            EndDate.Text = Session("BusinessUnitEndDate")
        End If
        If Not IsNothing(Session("BusinessUnitExpiryDate")) Then
            ExpiryDate.Text = Session("BusinessUnitExpiryDate")
        End If
        If Not IsNothing(Session("BusinessUnitRenewalDate")) Then
            RenewalDate.Text = Session("BusinessUnitRenewalDate")
        End If

' Trapped errors land here and the method returns without any report. The remaining fields are
' left as they were.
Err_Trapping:

    End Sub

End Class
