' Sets hover help text on the Contact page's input fields, buttons and their captions, written
' only in English. The single method reads the session's language value once and, on a match,
' assigns a fixed string to each control's ToolTip. For any other language nothing is assigned, so
' controls keep whatever ToolTip they already have. Being private, it runs only when called from
' within the Contact class.
Partial Class Contact
    Inherits System.Web.UI.Page
#Region "  Web Form Designer Generated Code  "

#End Region

    ''' <summary>
    ''' The controls must already exist on the page before this runs, because each assignment writes
    ''' straight to a control's ToolTip property.
    ''' </summary>
    Private Sub LoadToolTips()
        ' The session value is compared as a string, so only the exact text English matches; an
        ' empty or differently spelled value skips every assignment below.
        If Session("Language") = "English" Then

            ContactID.ToolTip = "Please enter the ContactID"
            FirstName.ToolTip = "Please enter the Contact's First Name"
            LastName.ToolTip = "Please enter the Contact's Last Name"
            Address.ToolTip = "Please enter the Contact's Address"
            City.ToolTip = "Please enter the Contact's City"
            State.ToolTip = "Please enter the Contact's State or Province"
            Country.ToolTip = "Please enter the Contact's Country"
            ZIP.ToolTip = "Please enter the Contact's Zip or Postal Code"
            Phone.ToolTip = "Please enter the Contact's Phone"
            Fax.ToolTip = "Please enter the Contact's Fax"
            Email.ToolTip = "Please enter the Contact's E-Mail"
            Pager.ToolTip = "Please enter the Contact's Pager"
            Workstation.ToolTip = "Please enter the Contact's Workstation number"
            ' This is the one tip that says what the value is used for, namely signing in, not
            ' only that it should be entered.
            Password.ToolTip = "Please enter the Contact's Password, used for logging into EasyAccessHelpDesk"
            Role.ToolTip = "Please enter the Contact's Role"
            Title.ToolTip = "Please enter the Contact's Title"
            DefaultLanguage.ToolTip = "Please enter the Contact's Language"
            SaveContactButton.ToolTip = "Click here to Save the Contact information"
            DeleteContactButton.ToolTip = "Click here to Delete the current Contact"
            SearchContactButton.ToolTip = "Click here to Search for Contacts"
            ClearContactButton.ToolTip = "Click here to clear the Contact information "
            Notes.ToolTip = "Please enter Notes or Comments about the Contact"
            Noteslabel.ToolTip = "Please enter Notes or Comments about the Contact"

            ' This tip describes an identifier rather than asking for input, unlike the field tips
            ' above.
            DBID.ToolTip = "Unique database identifier for the Contact"

            ' Each caption repeats its field's tip, so hovering either one shows the same hint.
            ContactIDLabel.ToolTip = "Please enter the ContactID"
            CompanyLabel.ToolTip = "Please enter the Contact's Company"
            CompanyDropDown.ToolTip = "Please select the Company the Contact Belongs to"
            FirstNameLabel.ToolTip = "Please enter the Contact's First Name"
            LastNameLabe.ToolTip = "Please enter the Contact's Last Name"
            AddressLabel.ToolTip = "Please enter the Contact's Address"
            CityLabel.ToolTip = "Please enter the Contact's City"
            StateProvLabel.ToolTip = "Please enter the Contact's State or Province"
            CountryLabel.ToolTip = "Please enter the Contact's Country"
            ZipLabel.ToolTip = "Please enter the Contact's Zip or Postal Code"
            PhoneLabel.ToolTip = "Please enter the Contact's Phone"
            FaxLabel.ToolTip = "Please enter the Contact's Fax"
            EMailLabel.ToolTip = "Please enter the Contact's E-Mail"
            PagerLabel.ToolTip = "Please enter the Contact's Pager"
            Workstationlabel.ToolTip = "Please enter the Contact's Workstation"
            PasswordLabel.ToolTip = "Please enter the Contact's Password"
            RoleLbel.ToolTip = "Please enter the Contact's Role"
            TitleLabel.ToolTip = "Please enter the Contact's Title"
            ' The four date fields get tips here, but no caption tips for them are set.
            StartDate.ToolTip = "Please enter the Contact Start Date"
            EndDate.ToolTip = "Please enter the Contact End Date"
            ExpiryDate.ToolTip = "Please enter the Contact Expiry Date"
            RenewalDate.ToolTip = "Please enter the Contact Renewal Date"

        End If


    End Sub

End Class
