' Gives the company form's input fields, labels and buttons their hover help text, and clears the
' form when the clear button is clicked. LoadToolTips writes English text only, chosen by the
' Language session value. The click handler calls ClearCompany, and the Tracing session value
' decides whether an error from that call is caught silently or passed on.
Partial Class Company
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Each assignment stands alone, so supporting a new control means adding one line inside the
    ''' English branch; controls not listed keep whatever ToolTip they already had.
    ''' </summary>
    Private Sub LoadToolTips()
        ' Only the exact value "English" applies text; any other language, or a missing session
        ' value, leaves every ToolTip unchanged.
        If Session("Language") = "English" Then
            Name.ToolTip = "Please enter the Company Name"
            Address.ToolTip = "Please enter the Company Address"
            City.ToolTip = "Please enter the Company City"
            Phone.ToolTip = "Please enter the Company Phone"
            Status.ToolTip = "Please enter the Company Status"
            State.ToolTip = "Please enter the Company State or Province"
            Fax.ToolTip = "Please enter the Company Fax"
            Category.ToolTip = "Please enter the Company Category "
            Country.ToolTip = "Please enter the Company Country"
            Website.ToolTip = "Please enter the Company Web Site"
            Connectivity.ToolTip = "Please enter the Company Connectivity"
            Zip.ToolTip = "Please enter the Company Zip or Postal code"
            Vendor.ToolTip = "Please enter the Company Vendor"
            SLA.ToolTip = "Please enter the Company Service Level Agreement"
            Comment.ToolTip = "Please enter a comment about the Company"
            ClearCompanyInfo.ToolTip = "Click here to clear out the Company Information"
            SaveCompany.ToolTip = "Click here to Save the Company"
            SearchCompany.ToolTip = "Click here to Search for Companies"
            DeleteCompany.ToolTip = "Click here to Delete the Company"
            DBID.ToolTip = "Unique database identifier "
            DBIDLabel.ToolTip = "Unique database identifier "
            NameLabel.ToolTip = "Please enter the Company name"
            AddressLabel.ToolTip = "Please enter the Company Address"
            CityLabel.ToolTip = "Please enter the Company City"
            StateProvLabel.ToolTip = "Please enter the Company State or Province"
            CountryLabel.ToolTip = "Please enter the Company Country"
            ZipLabel.ToolTip = "Please enter the Company Zip or Postal code"
            NotesLabel.ToolTip = "Please enter notes about the Company"
            Label3.ToolTip = "Please enter the Company Phone"
            FaxLabel.ToolTip = "Please enter the Company Fax"
            WebsiteLabel.ToolTip = "Please enter the Company Web Site"
            VendorLabel.ToolTip = "Please enter the Company Vendor"
            StatusLabel.ToolTip = "Please enter the Company Status"
            CategoryLabel.ToolTip = "Please enter the Company Category"
            ConnectivityLabel.ToolTip = "Please enter the Company Connectivity"
            SLALabel.ToolTip = "Please enter the Company Service Level Agreement"
            StartDate.ToolTip = "Please enter the Company Start Date"
            EndDate.ToolTip = "Please enter the Company End Date"
            ExpiryDate.ToolTip = "Please enter the Company Expiry Date"
            RenewalDate.ToolTip = "Please enter the Company Renewal Date"
        End If
    End Sub

    Private Sub ClearCompanyInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearCompanyInfo.Click
        ' Only a Tracing value of exactly "False" installs the handler; with any other value an
        ' error from ClearCompany goes up as an unhandled exception.
        If Session("Tracing") = "False" Then
            ' A runtime error jumps to exit_handler, which only ends the Sub, so a failed clear
            ' gives no notice.
            On Error GoTo exit_handler
        End If

        Call ClearCompany()

' Reached both after a normal clear and after a trapped error, and nothing here tells the two
' apart.
exit_handler:
    End Sub

End Class
