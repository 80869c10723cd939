' Sets hover tooltips on the organization page's input fields, labels and buttons, and handles the
' clear button. LoadToolTips assigns text only when the session language is "English"; for any
' other value, the controls keep whatever tooltips they already had. The clear handler delegates
' to ClearOrganization, and the session's tracing flag decides whether an error there is swallowed
' or raised.
Imports System.Web.UI

Partial Public Class f
    Inherits System.Web.UI.Page

    Private Sub LoadToolTips()

        ' Only the exact string "English" matches, so any other language or a missing session
        ' value skips every assignment below.
        If Session("Language") = "English" Then
            Name.ToolTip = "Please enter the Organization Name"
            Address.ToolTip = "Please enter the Organization Address"
            City.ToolTip = "Please enter the Organization City"
            Phone.ToolTip = "Please enter the Organization Phone"
            Status.ToolTip = "Please enter the Organization Status"
            State.ToolTip = "Please enter the Organization State or Province"
            Fax.ToolTip = "Please enter the Organization Fax"
            Category.ToolTip = "Please enter the Organization Category "
            Country.ToolTip = "Please enter the Organization Country"
            Website.ToolTip = "Please enter the Organization Web Site"
            Connectivity.ToolTip = "Please enter the Organization Connectivity"
            Zip.ToolTip = "Please enter the Organization Zip or Postal code"
            Vendor.ToolTip = "Please enter the Organization Vendor"
            SLA.ToolTip = "Please enter the Organization Service Level Agreement"
            Comment.ToolTip = "Please enter a comment about the Organization"
            ClearCompanyInfo.ToolTip = "Click here to clear out the Organization Information"
            SaveCompany.ToolTip = "Click here to Save the Organization"
            SearchOrganization.ToolTip = "Click here to Search for Companies"
            DeleteCompany.ToolTip = "Click here to Delete the Organization"
            ' The identifier field and its label get a plain description rather than an "enter"
            ' prompt.
            DBID.ToolTip = "Unique database identifier "
            DBIDLabel.ToolTip = "Unique database identifier "
            AddressLabel.ToolTip = "Please enter the Organization Address"
            CityLabel.ToolTip = "Please enter the Organization City"
            StateProvLabel.ToolTip = "Please enter the Organization State or Province"
            CountryLabel.ToolTip = "Please enter the Organization Country"
            ZipLabel.ToolTip = "Please enter the Organization Zip or Postal code"
            NotesLabel.ToolTip = "Please enter notes about the Organization"
            ' Label3 carries the phone prompt, so it is paired with the Phone field.
            Label3.ToolTip = "Please enter the Organization Phone"
            FaxLabel.ToolTip = "Please enter the Organization Fax"
            WebsiteLabel.ToolTip = "Please enter the Organization Web Site"
            VendorLabel.ToolTip = "Please enter the Organization Vendor"
            StatusLabel.ToolTip = "Please enter the Organization Status"
            CategoryLabel.ToolTip = "Please enter the Organization Category"
            ConnectivityLabel.ToolTip = "Please enter the Organization Connectivity"
            SLALabel.ToolTip = "Please enter the Organization Service Level Agreement"
            StartDate.ToolTip = "Please enter the Organization Start Date"
            EndDate.ToolTip = "Please enter the Organization End Date"
            ExpiryDate.ToolTip = "Please enter the Organization Expiry Date"
            RenewalDate.ToolTip = "Please enter the Organization Renewal Date"

        End If


    End Sub
    Private Sub ClearCompanyInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearCompanyInfo.Click
        ' The error trap is installed only when Tracing is exactly "False"; any other value lets
        ' exceptions from ClearOrganization propagate with full details.
        If Session("Tracing") = "False" Then
            On Error GoTo EndofSub
        End If
        ' With the trap active, any error here jumps straight to EndofSub, so a failed clear ends
        ' the handler without a message.
        ClearOrganization()

' Nothing follows this label, so a trapped error simply returns from the handler.
EndofSub:
    End Sub

End Class
