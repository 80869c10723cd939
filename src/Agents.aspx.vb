Imports Biz.DataAccess
Imports Biz.BizObjects

Partial Class Agents
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET assigns each of these fields from the control in the .aspx markup whose ID has the
    ''' same name. Renaming a field without changing its control ID leaves it Nothing at run time,
    ''' and any use then throws a NullReferenceException. The fields are Protected so the page class
    ''' ASP.NET generates from the markup, which inherits from this class, can set them. WithEvents
    ''' lets handlers attach to their events with Handles clauses.
    ''' </summary>
    Protected WithEvents LoginIDLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LoginID and the other TextBox fields hand back in Text exactly what the browser posted, with
    ''' no trimming, so spaces a user types before or after a login ID stay in the value and take
    ''' part in any comparison made with it.
    ''' </summary>
    Protected WithEvents LoginID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AgentNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AgentName As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PhoneLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents ManagerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LocationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Location As System.Web.UI.WebControls.TextBox
    Protected WithEvents PasswordLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Password and TempPassword are separate TextBox controls, each posting back its own Text, so
    ''' code that reads one never sees what was typed into the other.
    ''' </summary>
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents AvailabilityLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DropDownList posts back only its selected item, and its SelectedValue holds no value while
    ''' the list has no items, so Availability and the other lists must be filled before a selection
    ''' can be read from them.
    ''' </summary>
    Protected WithEvents Availability As System.Web.UI.WebControls.DropDownList
    Protected WithEvents NotificationMethodLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotificationMethod As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AgentGroupListLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AgentGroupList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AgentPermissionsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AgentPermissions As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignmentCountLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignmentCount As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Groups through Escalations are plain Buttons; because they are declared WithEvents, a
    ''' handler in this class can use a clause such as Handles Groups.Click, and a button with no
    ''' handler still posts the page back but runs nothing for its click.
    ''' </summary>
    Protected WithEvents Groups As System.Web.UI.WebControls.Button
    Protected WithEvents Categorizations As System.Web.UI.WebControls.Button
    Protected WithEvents GroupAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents AgentAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents Notifications As System.Web.UI.WebControls.Button
    Protected WithEvents Escalations As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The agent's email input is named AgentEmail, not Email, though its caption is EmailLabel,
    ''' and CorporateEmail further down is a separate box, so code must name the exact field it
    ''' means.
    ''' </summary>
    Protected WithEvents AgentEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearAgentInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SaveAgent As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAgent As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' dbid is a TextBox, so its value arrives as a String in Text and must be converted before any
    ''' numeric use; Visual Basic names ignore case, so another member spelled DBID would clash with
    ''' this field, while DBIDLabel is a distinct name.
    ''' </summary>
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox
    Protected WithEvents OriginalLoginIDLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' OriginalLoginID is a second TextBox beside LoginID, so a postback can carry two login values
    ''' at the same time, one in each box.
    ''' </summary>
    Protected WithEvents OriginalLoginID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Yes and No are ordinary Buttons; their names mean nothing to the runtime, which raises Click
    ''' only for whichever of them submitted the form.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The LinkButton fields render as links but post back through client script that ASP.NET
    ''' emits, so they need script enabled in the browser, unlike Logout and the other Button
    ''' fields, which submit the form directly.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Auditing As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Numbered names like this one, Label2 to Label5, Label8, LinkButton1 and LinkButton2 follow
    ''' the same rule: each must stay the same as its control ID in the markup.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Expiry, StartDate, CreateDate and LastModifiedDate are TextBoxes, so each value arrives as
    ''' free text; parsing it with DateTime.Parse and no culture argument uses the culture of the
    ''' thread handling the request, so the same text can give different dates under different
    ''' cultures.
    ''' </summary>
    Protected WithEvents Expiry As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Because this field is itself named Label, an unqualified Label inside this class refers to
    ''' the field rather than the type. That is why every type in this list is written fully
    ''' qualified.
    ''' </summary>
    Protected WithEvents Label As System.Web.UI.WebControls.Label
    Protected WithEvents PrintAgentInfo As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' This field's type comes from the Crystal Reports web assembly, so the project must reference
    ''' that assembly to compile.
    ''' </summary>
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents TempPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CorporateEmailLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CorporateEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents ACDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ACD As System.Web.UI.WebControls.TextBox
    Protected WithEvents PagerNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PagerNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents CostCenterLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' CostCenter and the other organisation lists are DropDownLists, so each should post back only
    ''' a value that was among its items when the page was rendered; with event validation on,
    ''' ASP.NET rejects a posted value that was not in the rendered list and throws.
    ''' </summary>
    Protected WithEvents CostCenter As System.Web.UI.WebControls.DropDownList
    Protected WithEvents FaxNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents FaxNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents MobileNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MobileNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents MailStationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MailStation As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignmentAvailabilityLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' AssignmentAvailability and Availability are two distinct DropDownLists, each with its own
    ''' items and selection, so setting one leaves the other unchanged.
    ''' </summary>
    Protected WithEvents AssignmentAvailability As System.Web.UI.WebControls.DropDownList
    Protected WithEvents VIPLabel As System.Web.UI.WebControls.Label
    Protected WithEvents VIP As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ProfileStatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ProfileStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents WebAccessLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WebAccess As System.Web.UI.WebControls.TextBox
    Protected WithEvents CorporateIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CorporateID As System.Web.UI.WebControls.TextBox
    Protected WithEvents NickNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NickName As System.Web.UI.WebControls.TextBox
    Protected WithEvents JobTitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents JobTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents MiddleNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MiddleName As System.Web.UI.WebControls.TextBox
    Protected WithEvents FirstNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents FirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents HumanResourceManagerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents HumanResourceManager As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BackupAgentLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The backup agent list is named BackupAgentID while its caption is BackupAgentLabel, so the
    ''' two names do not share a stem; code and markup must both use BackupAgentID.
    ''' </summary>
    Protected WithEvents BackupAgentID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DefaultLanguageLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DefaultLanguage As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DefaultConsoleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DefaultConsole As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CountryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Country As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DefaultGroupLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DefaultGroup As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkstationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Workstation As System.Web.UI.WebControls.TextBox
    Protected WithEvents StateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Zip As System.Web.UI.WebControls.TextBox
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Title is the one control field declared without WithEvents, so no Handles clause can attach
    ''' to its events. Page also has a Title property, and this field hides it inside this class, so
    ''' an unqualified Title here means the text box, not the browser title.
    ''' </summary>
    Protected Title As System.Web.UI.WebControls.TextBox
    Protected WithEvents SLALabel As System.Web.UI.WebControls.Label
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DepartmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Department As System.Web.UI.WebControls.DropDownList
    Protected WithEvents OrganizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Organization As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SiteLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The site list is named SiteDropDown, not Site, so its control ID in the markup must also be
    ''' SiteDropDown for the field to be assigned.
    ''' </summary>
    Protected WithEvents SiteDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BusinessUnitLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BusinessUnit As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Company As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' CreateDate, Submitter, LastModifiedBy and LastModifiedDate are TextBoxes like the editable
    ''' inputs; if the markup marks one ReadOnly, ASP.NET does not load a posted value into its
    ''' Text, and otherwise a user can post changed text in it.
    ''' </summary>
    Protected WithEvents CreateDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents LocationInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents ContactInformationLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Manager is declared far from ManagerLabel; the order of these declarations has no effect,
    ''' since each field is matched to its control by name alone.
    ''' </summary>
    Protected WithEvents Manager As System.Web.UI.WebControls.DropDownList
    Protected WithEvents EmployeeNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmployeeNumber As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its Text into the page with no surrounding element
    ''' of its own, so it takes no style or CSS class and any layout around the message has to come
    ''' from the markup.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Agent is a Button whose name differs from the page class Agents by one letter; Agent refers
    ''' to the button and Agents to the page type, so the two must not be confused when renaming
    ''' either.
    ''' </summary>
    Protected WithEvents Agent As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' ASP.NET creates the page through a public parameterless constructor, so this one must stay
    ''' even though it is empty. DebuggerNonUserCode makes the debugger step over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

End Class
