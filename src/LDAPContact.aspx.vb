Imports Biz.Contact.ContactFields
Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is bound to the server control whose ID matches its name, so renaming one here or
    ''' in the markup means changing both. For that reason, names such as LastNameLabe and RoleLbel
    ''' must stay exactly as spelled. WithEvents lets handlers attach with a Handles clause.
    ''' Protected access lets the page class built from the markup assign these fields.
    ''' </summary>
    Protected WithEvents ContactID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' FirstName through Role hold the editable contact values. A TextBox returns an empty string,
    ''' not Nothing, when the user leaves it blank, so code that reads these fields should test for
    ''' empty text.
    ''' </summary>
    Protected WithEvents FirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' State is a DropDownList, unlike the free-text City and Country boxes. Its value is read
    ''' through SelectedValue or SelectedItem, and SelectedItem is Nothing while no item is
    ''' selected.
    ''' </summary>
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Country As System.Web.UI.WebControls.TextBox
    Protected WithEvents ZIP As System.Web.UI.WebControls.TextBox
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Fax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Email As System.Web.UI.WebControls.TextBox
    Protected WithEvents Pager As System.Web.UI.WebControls.TextBox
    Protected WithEvents Workstation As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' If the markup sets TextMode to Password, this box does not render its value back to the
    ''' browser after a postback. Any value it needs must then be supplied again on each round trip.
    ''' </summary>
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents Role As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Title is the only field here declared without WithEvents. A Handles clause naming Title
    ''' would not compile, so any handler for it has to be attached with AddHandler.
    ''' </summary>
    Protected Title As System.Web.UI.WebControls.TextBox
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Click handlers for these buttons run after the page's Load event in the postback life cycle.
    ''' Anything set up during load is therefore already in place when they run.
    ''' </summary>
    Protected WithEvents SaveContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents ClearContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents Notes As System.Web.UI.WebControls.TextBox
    Protected WithEvents Noteslabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ContactIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents FirstNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastNameLabe As System.Web.UI.WebControls.Label
    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StateProvLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CountryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PhoneLabel As System.Web.UI.WebControls.Label
    Protected WithEvents FaxLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EMailLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PagerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Workstationlabel As System.Web.UI.WebControls.Label
    Protected WithEvents PasswordLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RoleLbel As System.Web.UI.WebControls.Label
    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Generic IDs such as Label1, Label2, Label3, Panel2 and DataGrid1 follow the same binding
    ''' rule as the descriptive ones.
    ''' </summary>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DataGrid1 raises events such as PageIndexChanged and ItemCommand, which a Handles clause can
    ''' catch through this field. After setting CurrentPageIndex, the grid must be bound again
    ''' before the new page shows.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Setting Panel2.Visible to False hides every control inside it, and none of them are
    ''' rendered.
    ''' </summary>
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' A LinkButton renders as a hyperlink that posts back through client script. These links
    ''' therefore only raise their Click events when script runs in the browser.
    ''' </summary>
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents SelectContact As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CompanyLookup As System.Web.UI.WebControls.Button
    Protected WithEvents DepartmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Department As System.Web.UI.WebControls.TextBox
    Protected WithEvents OfficeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Office As System.Web.UI.WebControls.TextBox
    Protected WithEvents TraderIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents TraderID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AliasLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The field is named Aliasfield because Alias is a reserved word in Visual Basic and cannot be
    ''' used as a plain identifier.
    ''' </summary>
    Protected WithEvents Aliasfield As System.Web.UI.WebControls.TextBox
    Protected WithEvents MachineLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Machine As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Company As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataSources As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveAgent As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Literal writes its Text with no wrapping element. In its default PassThrough mode the text
    ''' is not HTML-encoded, so whatever is assigned here reaches the browser as markup.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SelectContactForChange As System.Web.UI.WebControls.Button
    Protected WithEvents SelectContactForTask As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Declaration order has no effect on binding, so DBIDLabel pairs with DBID by ID even though
    ''' it is declared apart from it.
    ''' </summary>
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The constructor runs before the control tree is built, so every control field above is still
    ''' Nothing here. Code that reads or sets controls belongs in page events instead.
    ''' </summary>
    Public Sub New()
    End Sub

    End Class
