Option Strict Off

Imports ADODB
Imports System
Imports System.DateTime
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class Agents
    Inherits System.Web.UI.Page

    Private Sub SaveAgent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAgent.Click

        If Session("Tracing") = "False" Then
            'these errors are now handled in the .biz page itself, lets not have them double reported
            On Error GoTo GracefulErrorTrap
        Else
            'leave off the error trap to let them fall through to the master error handling page
        End If
        Dim bizObject As Object
        Dim Args() As Object
        Dim FIUpdate As Boolean

        If dbid.Text = "" Then
            FIUpdate = True
        Else
            FIUpdate = False
        End If


        'need to have login id, email, phone and assigned incedents present

        'login Id
        If Trim(LoginID.Text) = "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "Please enter the Login ID.  " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'email address
        If Trim(AgentEmail.Text) = "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "Please enter the E-Mail Address.  " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'phone number
        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "Please enter the Phone Number. " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'assigned incedents
        If IsNothing(AssignmentCount) = False And AssignmentCount.Text <> "" Then
            If IsNumeric(AssignmentCount.Text) = False OrElse CDbl(AssignmentCount.Text) < 0 OrElse CDbl(AssignmentCount.Text) <> Int(CDbl(AssignmentCount.Text)) Then
                ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "Please enter a numeric value for the Assignment count. Please ues a non-negative whole number.   " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

        End If

        Dim rs As New Recordset, AgentLoginID As String
        'are we inserting an agent?... if so, we need to check to see that the Login ID isnt already taken

        'Single Quote Fix
        AgentLoginID = Replace(LoginID.Text, "'", "''")

        If dbid.Text = "" Or IsNothing(dbid.Text) Then
            'agent ID check
            bizObject = CreateObject("EasyAccess.biz")

            Dim LoginExists As Boolean = bizObject.checkAgentExists(AgentLoginID, 0, Session("LoginType"), Session("LoginID"), Session.SessionID)

            bizObject = Nothing

            'if the agent id already exists... cancel the save
            If LoginExists = True Then
                ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">MsgBox " & """" & "There is already an Agent LoginID of " & Server.HtmlEncode(Replace(Replace(LoginID.Text, vbCr, " "), vbLf, " ")) & ". Please specify a unique LoginID.  " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

        End If

        'if the assignment count is blank, then change it to a zero
        If AssignmentCount.Text = "" Or IsNothing(AssignmentCount.Text) Then
            AssignmentCount.Text = 0
        End If

        ReDim Args(255)

        'LoginID

        If IsNothing(LoginID.Text) = False And LoginID.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(0) = "AgentID = '" & Replace(LoginID.Text, "'", "''") & "'"
        Else
            Args(0) = "AgentID = NULL"
        End If

        'AgentName
        If IsNothing(AgentName.Text) = False And AgentName.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(1) = "Name = '" & Replace(AgentName.Text, "'", "''") & "'"
        Else
            Args(1) = "Name = NULL"
        End If

        'EmployeeNumber
        If IsNothing(EmployeeNumber.Text) = False And EmployeeNumber.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(2) = "EmployeeNumber = '" & Replace(EmployeeNumber.Text, "'", "''") & "'"
        Else
            Args(2) = "EmployeeNumber = NULL"
        End If

        'AgentEmail
        If IsNothing(AgentEmail.Text) = False And AgentEmail.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(3) = "EMailAddress = '" & Replace(AgentEmail.Text, "'", "''") & "'"
        Else
            Args(3) = "EMailAddress = NULL"
        End If

        'Phone
        If IsNothing(Phone.Text) = False And Phone.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(4) = "PhoneNumber = '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            Args(4) = "PhoneNumber = NULL"
        End If

        'Location
        If IsNothing(Location.Text) = False And Location.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(5) = "Location = '" & Replace(Location.Text, "'", "''") & "'"
        Else
            Args(5) = "Location = NULL"
        End If

        'Manager
        If IsNothing(Manager.SelectedItem) = False AndAlso Manager.SelectedItem.Text <> "" Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(6) = "Manager = '" & Replace(Manager.SelectedItem.Text, "'", "''") & "'"
        Else
            Args(6) = "Manager = NULL"
        End If

        'Password
        If IsNothing(Password) = False Then
            If Password.Text <> "NotChanged" Then
                Args(7) = "AgentPassword = '" & Replace(Password.Text, "'", "''") & "'"
            End If
        End If

        'CostCenter
        If IsNothing(CostCenter.SelectedItem) = False Then
            If Trim(CostCenter.SelectedItem.Text) <> "" Then
                Args(8) = "CostCenter = '" & Replace(CostCenter.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(8) = "CostCenter = ''"
            End If
        Else
            Args(8) = "CostCenter = ''"

        End If
        'AssignmentAvailability
        If IsNothing(AssignmentAvailability.SelectedItem) = False Then
            If Trim(AssignmentAvailability.SelectedItem.Text) <> "" Then
                Args(9) = "AssignmentAvailability = '" & Replace(AssignmentAvailability.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(9) = "AssignmentAvailability = ''"
            End If
        Else
            Args(9) = "AssignmentAvailability = ''"

        End If

        'VIP
        If IsNothing(VIP.SelectedItem) = False Then
            If Trim(VIP.SelectedItem.Text) <> "" Then
                Args(10) = "VIP = '" & Replace(VIP.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(10) = "VIP = ''"
            End If
        Else
            Args(10) = "VIP = ''"

        End If
        'ProfileStatus
        If IsNothing(ProfileStatus.SelectedItem) = False Then
            If Trim(ProfileStatus.SelectedItem.Text) <> "" Then
                Args(11) = "ProfileStatus = '" & Replace(ProfileStatus.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(11) = "ProfileStatus = ''"
            End If
        Else
            Args(11) = "ProfileStatus = ''"

        End If
        'HumanResourceManager
        If IsNothing(HumanResourceManager.SelectedItem) = False Then
            If Trim(HumanResourceManager.SelectedItem.Text) <> "" Then
                Args(12) = "HumanResourceManager = '" & Replace(HumanResourceManager.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(12) = "HumanResourceManager = ''"
            End If
        Else
            Args(12) = "HumanResourceManager = ''"

        End If
        'BackupAgentID
        If IsNothing(BackupAgentID.SelectedItem) = False Then
            If Trim(BackupAgentID.SelectedItem.Text) <> "" Then
                Args(13) = "BackupAgentID = '" & Replace(BackupAgentID.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(13) = "BackupAgentID = ''"
            End If
        Else
            Args(13) = "BackupAgentID = ''"

        End If
        'State
        If IsNothing(State.SelectedItem) = False Then
            If Trim(State.SelectedItem.Text) <> "" Then
                Args(14) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(14) = "State = ''"
            End If
        Else
            Args(14) = "State = ''"
        End If

        'SLA
        If IsNothing(SLA.SelectedItem) = False Then
            If Trim(SLA.SelectedItem.Text) <> "" Then
                Args(15) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(15) = "SLA = ''"
            End If
        Else
            Args(15) = "SLA = ''"
        End If


        'Availability ... AgentStatus
        If IsNothing(Availability.SelectedItem) = False Then
            If Trim(Availability.SelectedItem.Text) <> "" Then
                Args(16) = "AgentStatus = '" & Replace(Availability.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(16) = "AgentStatus = ''"
            End If
        Else
            Args(16) = "AgentStatus = ''"
        End If

        'Assignment Count
        If IsNothing(AssignmentCount.Text) = False And AssignmentCount.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(17) = "AssignedIncidents = '" & Replace(AssignmentCount.Text, "'", "''") & "'"
        Else
            Args(17) = "AssignedIncidents = NULL"
        End If

        'NotificationMethod
        If IsNothing(NotificationMethod.SelectedItem) = False Then
            If Trim(NotificationMethod.SelectedItem.Text) <> "" Then
                Args(18) = "NotificationMethod = '" & Replace(NotificationMethod.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(18) = "NotificationMethod = ''"
            End If
        Else
            Args(18) = "NotificationMethod = ''"
        End If

        'Corporate Email
        If IsNothing(CorporateEmail.Text) = False And CorporateEmail.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(19) = "CorporateEmail = '" & Replace(CorporateEmail.Text, "'", "''") & "'"
        Else
            Args(19) = "CorporateEmail = NULL"
        End If

        'ACD
        If IsNothing(ACD.Text) = False And ACD.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(20) = "ACD = '" & Replace(ACD.Text, "'", "''") & "'"
        Else
            Args(20) = "ACD = NULL"
        End If

        'PagerNumber
        If IsNothing(PagerNumber.Text) = False And PagerNumber.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(21) = "PagerNumber = '" & Replace(PagerNumber.Text, "'", "''") & "'"
        Else
            Args(21) = "PagerNumber = NULL"
        End If

        'FaxNumber
        If IsNothing(FaxNumber.Text) = False And FaxNumber.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(22) = "FaxNumber = '" & Replace(FaxNumber.Text, "'", "''") & "'"
        Else
            Args(22) = "FaxNumber = NULL"
        End If

        'MobileNumber
        If IsNothing(MobileNumber.Text) = False And MobileNumber.Text <> " " Then
            'Single Quote Fix
            Args(23) = "MobileNumber = '" & Replace(MobileNumber.Text, "'", "''") & "'"
        Else
            Args(23) = "MobileNumber = NULL"
        End If

        'MailStation
        If IsNothing(MailStation.Text) = False And MailStation.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(24) = "MailStation = '" & Replace(MailStation.Text, "'", "''") & "'"
        Else
            Args(24) = "MailStation = NULL"
        End If

        'WebAccess
        If IsNothing(WebAccess.Text) = False And WebAccess.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(25) = "WebAccessID = '" & Replace(WebAccess.Text, "'", "''") & "'"
        Else
            Args(25) = "WebAccessID = NULL"
        End If

        'CorporateID
        If IsNothing(CorporateID.Text) = False And CorporateID.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(26) = "CorporateID = '" & Replace(CorporateID.Text, "'", "''") & "'"
        Else
            Args(26) = "CorporateID = NULL"
        End If

        'Nickname
        If IsNothing(NickName.Text) = False And NickName.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(27) = "NickName = '" & Replace(NickName.Text, "'", "''") & "'"
        Else
            Args(27) = "NickName = NULL"
        End If

        'JobTitle
        If IsNothing(JobTitle.Text) = False And JobTitle.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(28) = "JobTitle = '" & Replace(JobTitle.Text, "'", "''") & "'"
        Else
            Args(28) = "JobTitle = NULL"
        End If

        'LastName
        If IsNothing(LastName.Text) = False And LastName.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(29) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        Else
            Args(29) = "LastName = NULL"
        End If

        'MiddleName
        If IsNothing(MiddleName.Text) = False And MiddleName.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(30) = "MiddleName = '" & Replace(MiddleName.Text, "'", "''") & "'"
        Else
            Args(30) = "MiddleName = NULL"
        End If

        'FirstName 
        If IsNothing(FirstName.Text) = False And FirstName.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(31) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        Else
            Args(31) = "FirstName = NULL"
        End If


        'StartDate 
        If IsNothing(StartDate.Text) = False And StartDate.Text <> " " And IsDate(StartDate.Text) = True Then
            Dim TempStartDate As String = ""
            TempStartDate = Microsoft.VisualBasic.DateAndTime.Year(CDate(StartDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Month(CDate(StartDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(StartDate.Text)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(StartDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(StartDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(StartDate.Text))

            Args(32) = "StartDate = '" & Trim(TempStartDate) & "'"

        Else
            Args(32) = "StartDate = NULL"

        End If

        'Workstation
        If IsNothing(Workstation.Text) = False And Workstation.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(33) = "Workstation = '" & Replace(Workstation.Text, "'", "''") & "'"
        Else
            Args(33) = "Workstation = NULL"
        End If

        'Zip
        If IsNothing(Zip.Text) = False And Zip.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(34) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        Else
            Args(34) = "Zip = NULL"
        End If

        'City
        If IsNothing(City.Text) = False And City.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(35) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Else
            Args(35) = "City = NULL"
        End If

        'Address
        If IsNothing(Address.Text) = False And Address.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(36) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        Else
            Args(36) = "Address = NULL"
        End If

        'Title
        If IsNothing(Title.Text) = False And Title.Text <> " " Then
            'escape quotes in the text field input so that the SQL statement doesnt fail
            'Single Quote Fix
            Args(37) = "Title = '" & Replace(Title.Text, "'", "''") & "'"
        Else
            Args(37) = "Title = NULL"
        End If

        'Company
        If IsNothing(Company.SelectedItem) = False Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                Args(38) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(38) = "Company = ''"
            End If
        Else
            Args(38) = "Company = ''"
        End If

        'BusinessUnit
        If IsNothing(BusinessUnit.SelectedItem) = False Then
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                Args(39) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(39) = "BusinessUnit = ''"
            End If
        Else
            Args(39) = "BusinessUnit = ''"
        End If


        'Site
        If IsNothing(SiteDropDown.SelectedItem) = False Then
            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                Args(40) = "Site = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(40) = "Site = ''"
            End If
        Else
            Args(40) = "Site = ''"
        End If

        'Organization
        If IsNothing(Organization.SelectedItem) = False Then
            If Trim(Organization.SelectedItem.Text) <> "" Then
                Args(41) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(41) = "Organization = ''"
            End If
        Else
            Args(41) = "Organization = ''"
        End If

        'Department
        If IsNothing(Department.SelectedItem) = False Then
            If Trim(Department.SelectedItem.Text) <> "" Then
                Args(42) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(42) = "Department = ''"
            End If
        Else
            Args(42) = "Department = ''"

        End If

        'DefaultLanguage
        If IsNothing(DefaultLanguage.SelectedItem) = False Then
            If Trim(DefaultLanguage.SelectedItem.Text) <> "" Then
                Args(43) = "Language = '" & Replace(DefaultLanguage.SelectedItem.Text, "'", "''") & "'"

                If LoginID.Text = Session("LoginID") Then
                    Session.Remove("Language")

                    'set the language for the webpage!
                    Session.Add("Language", DefaultLanguage.SelectedItem.Text)
                End If
            Else
                Args(43) = "Language = ''"
            End If
        Else
            Args(43) = "Language = ''"
        End If


        'DefaultConsole
        If IsNothing(DefaultConsole.SelectedItem) = False Then
            If Trim(DefaultConsole.SelectedItem.Text) <> "" Then
                Args(44) = "DefaultConsole = '" & Replace(DefaultConsole.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(44) = "DefaultConsole = ''"
            End If
        Else
            Args(44) = "DefaultConsole = ''"
        End If

        'Country
        If IsNothing(Country.SelectedItem) = False Then
            If Trim(Country.SelectedItem.Text) <> "" Then
                Args(45) = "Country = '" & Replace(Country.SelectedItem.Text, "'", "''") & "'"
            Else
                Args(45) = "Country = ''"
            End If
        Else
            Args(45) = "Country = ''"
        End If



        If dbid.Text = "" Then

            Dim CurrentDateTime As String

            'CreateDate 
            Dim dtNow As Date = Now()
            If Trim(Now().ToString).Length <> 0 And IsDate(Now()) = True Then
                Dim TempStartDate As String = ""
                TempStartDate = Microsoft.VisualBasic.DateAndTime.Year(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)
                Args(46) = "CreateDate = '" & Trim(TempStartDate) & "'"
            End If

            'Submitter
            CurrentDateTime = ""
            CurrentDateTime = Microsoft.VisualBasic.DateAndTime.Year(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)
            Args(47) = "Submitter = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"

            'LastModifiedBy
            Args(48) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"

            'LastModifiedDate
            Args(49) = "LastModifiedDate = '" & Trim(CurrentDateTime) & "'"

            bizObject = CreateObject("EasyAccess.biz")

            Dim templateid As Object = bizObject.EASave("Agents", "AgentIDInt", Args, Session("LoginType"), Session("LoginID"), Session.SessionID)

            bizObject = Nothing

            dbid.Text = templateid

        Else

            'updating an agent record!
            Dim QualifierString, Submitter As String, ID

            'LastModifiedBy
            Dim CurrentDateTime As String
            Dim dtNow As Date = Now()
            CurrentDateTime = Microsoft.VisualBasic.DateAndTime.Year(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)
            Args(48) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"

            'LastModifiedDate
            Args(49) = "LastModifiedDate = '" & Trim(CurrentDateTime) & "'"


            Dim AgentIDValue As Long
            If Not Long.TryParse(dbid.Text, NumberStyles.Integer, CultureInfo.InvariantCulture, AgentIDValue) Then
                Exit Sub
            End If

            QualifierString = "AgentIDint = " & AgentIDValue.ToString(CultureInfo.InvariantCulture)

            'same for the instance ID
            Submitter = Session("LoginID")
            ID = dbid.Text

            'Run the SQL statement

            bizObject = CreateObject("EasyAccess.biz")

            Dim aid As Object = bizObject.EAUpdate(ID, "Agents", QualifierString, Submitter, Args, Session("LoginType"), Session("LoginID"), Session.SessionID)

            bizObject = Nothing

        End If

        BindData()

        SaveAgent.Text = "Modify Agent"

        TempPassword.Text = "NotChanged"

GracefulErrorTrap:

    End Sub

End Class
