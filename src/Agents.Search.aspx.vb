' Handles the Search button on the agent list page by turning the filled-in search fields into one
' filter string, storing it in the session and rebinding the grid. Text boxes each add a prefix
' match (column Like 'value%') and drop-down lists each add an exact match on the selected item's
' text, all joined with And in a fixed order. A non-blank start date must parse as a date before
' any filter is built, or the click ends with a client-side message. Paging and highlight state in
' the session are cleared and the grid is reset to its first page before BindData runs. Errors are
' reported through a VBScript message box written into ErrorMessage.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Public Class Agents
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs in order: date check, filter building, session update, paging reset, then BindData. An
    ''' empty form still produces a filter, so the grid is rebound with every row rather than left
    ''' unchanged.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' Starts as Nothing, and Len treats Nothing as zero, so the first clause added has no
        ' leading And and each later clause gets " And " in front. This local string holds the
        ' criteria until it is saved to the session.
        Dim MyFilter As String
        ' Errors are trapped only when the session's Tracing value is the string "False".
        ' Otherwise a runtime error is left untrapped. The handler shows the error text as a
        ' message, and session changes already made are kept.
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler
        ' Only a non-blank start date is checked. Blank or whitespace-only text skips validation
        ' and adds no StartDate clause later.
        If Trim(StartDate.Text) <> "" Then
            ' IsDate accepts any text the current culture can parse as a date or time, so a time
            ' alone also passes. On failure no filter is built, and the session criteria and grid
            ' keep their previous state.
            If Not IsDate(StartDate.Text) Then
                ' The message shown is the application-level entry whose key is the session
                ' language followed by the English sentence. It is written out as a VBScript block
                ' that the browser runs when the page loads, with the session's MsgBoxTitle as the
                ' box title.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' LoginID searches the AgentID column. Text values are matched as prefixes: single quotes
        ' are doubled so the value stays inside the quoted literal, and % is appended. For
        ' example, o'br gives AgentID Like 'o''br%'. The blank test uses Trim, but the untrimmed
        ' text goes into the clause, so leading spaces become part of the prefix.
        If Not IsNothing(LoginID.Text) And Trim(LoginID.Text) <> "" Then MyFilter = "AgentID Like '" & Replace(LoginID.Text, "'", "''") & "%'"
        ' AgentName maps to the Name column. With LoginID ab and AgentName Sm, the filter becomes
        ' AgentID Like 'ab%' And Name Like 'Sm%'.
        If Not IsNothing(AgentName.Text) And Trim(AgentName.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Name Like '" & Replace(AgentName.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Name Like '" & Replace(AgentName.Text, "'", "''") & "%'"
            End If
        End If

        ' Title is a free-text prefix match on the Title column, separate from the JobTitle field
        ' further down.
        If Not IsNothing(Title.Text) And Trim(Title.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Title Like '" & Replace(Title.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Title Like '" & Replace(Title.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(FirstName.Text) And Trim(FirstName.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "FirstName Like '" & Replace(FirstName.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And FirstName Like '" & Replace(FirstName.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(MiddleName.Text) And Trim(MiddleName.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "MiddleName Like '" & Replace(MiddleName.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And MiddleName Like '" & Replace(MiddleName.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(LastName.Text) And Trim(LastName.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(EmployeeNumber.Text) And Trim(EmployeeNumber.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "EmployeeNumber Like '" & Replace(EmployeeNumber.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And EmployeeNumber Like '" & Replace(EmployeeNumber.Text, "'", "''") & "%'"
            End If
        End If

        ' Drop-down lists are checked for a selected item before its text is read, then matched
        ' with = rather than Like. The item's display Text is used, not its Value, so the column
        ' must hold the same text the list shows. An item whose text is blank or only spaces adds
        ' no clause and so acts as no filter.
        If Not IsNothing(Availability.SelectedItem) Then
            If Trim(Availability.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    ' Replace runs before Trim, so spaces around the item text are dropped from
                    ' the compared value. Availability maps to the AgentStatus column.
                    MyFilter = "AgentStatus = '" & Trim(Replace(Availability.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And AgentStatus = '" & Trim(Replace(Availability.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' Company, BusinessUnit, Organization, Department and Manager below follow the same
        ' exact-match rule, one clause per list with a non-blank selected item.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "BusinessUnit = '" & Trim(Replace(BusinessUnit.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And BusinessUnit = '" & Trim(Replace(BusinessUnit.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' SiteDropDown filters the Site column.
        If Not IsNothing(SiteDropDown.SelectedItem) Then
            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Site = '" & Trim(Replace(SiteDropDown.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Site = '" & Trim(Replace(SiteDropDown.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Organization = '" & Trim(Replace(Organization.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Organization = '" & Trim(Replace(Organization.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(Department.SelectedItem) Then
            If Trim(Department.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Department = '" & Trim(Replace(Department.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Department = '" & Trim(Replace(Department.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(Manager.SelectedItem) Then
            If Trim(Manager.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Manager = '" & Trim(Replace(Manager.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Manager = '" & Trim(Replace(Manager.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' AgentEmail searches the EMailAddress column and Phone, below, searches PhoneNumber, both
        ' as prefix matches.
        If Not IsNothing(AgentEmail.Text) And Trim(AgentEmail.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "EMailAddress Like '" & Replace(AgentEmail.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And EMailAddress Like '" & Replace(AgentEmail.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(Phone.Text) And Trim(Phone.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "PhoneNumber Like '" & Replace(Phone.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And PhoneNumber Like '" & Replace(Phone.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(NotificationMethod.SelectedItem) Then
            If Trim(NotificationMethod.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "NotificationMethod = '" & Trim(Replace(NotificationMethod.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And NotificationMethod = '" & Trim(Replace(NotificationMethod.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(AssignmentAvailability.SelectedItem) Then
            If Trim(AssignmentAvailability.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "AssignmentAvailability = '" & Trim(Replace(AssignmentAvailability.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And AssignmentAvailability = '" & Trim(Replace(AssignmentAvailability.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' BackupAgentID is compared by the list's display text, so a match needs the column to
        ' store that same text.
        If Not IsNothing(BackupAgentID.SelectedItem) Then
            If Trim(BackupAgentID.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "BackupAgentID = '" & Trim(Replace(BackupAgentID.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And BackupAgentID = '" & Trim(Replace(BackupAgentID.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            If Trim(SLA.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "SLA = '" & Trim(Replace(SLA.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And SLA = '" & Trim(Replace(SLA.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' Location, MailStation, Workstation, Address, City and Zip are all prefix matches. A
        ' partial zip such as 123 matches every Zip value that begins with 123.
        If Not IsNothing(Location.Text) And Trim(Location.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Location Like '" & Replace(Location.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Location Like '" & Replace(Location.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(MailStation.Text) And Trim(MailStation.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "MailStation Like '" & Replace(MailStation.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And MailStation Like '" & Replace(MailStation.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(Workstation.Text) And Trim(Workstation.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Workstation Like '" & Replace(Workstation.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Workstation Like '" & Replace(Workstation.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(Address.Text) And Trim(Address.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Address Like '" & Replace(Address.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Address Like '" & Replace(Address.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(City.Text) And Trim(City.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "City Like '" & Replace(City.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And City Like '" & Replace(City.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(Zip.Text) And Trim(Zip.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "Zip Like '" & Replace(Zip.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And Zip Like '" & Replace(Zip.Text, "'", "''") & "%'"
            End If
        End If

        ' State and Country, unlike City and Zip above, come from lists and must match exactly.
        If Not IsNothing(State.SelectedItem) Then
            If Trim(State.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "State = '" & Trim(Replace(State.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And State = '" & Trim(Replace(State.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(Country.SelectedItem) Then
            If Trim(Country.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "Country = '" & Trim(Replace(Country.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And Country = '" & Trim(Replace(Country.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' CorporateEmail maps to the CorporateEMail column. It and the MobileNumber, FaxNumber and
        ' PagerNumber fields below match by prefix, so 555 matches every value beginning with 555.
        If Not IsNothing(CorporateEmail.Text) And Trim(CorporateEmail.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "CorporateEMail Like '" & Replace(CorporateEmail.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And CorporateEMail Like '" & Replace(CorporateEmail.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(MobileNumber.Text) And Trim(MobileNumber.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "MobileNumber Like '" & Replace(MobileNumber.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And MobileNumber Like '" & Replace(MobileNumber.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(FaxNumber.Text) And Trim(FaxNumber.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "FaxNumber Like '" & Replace(FaxNumber.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And FaxNumber Like '" & Replace(FaxNumber.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(PagerNumber.Text) And Trim(PagerNumber.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "PagerNumber Like '" & Replace(PagerNumber.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And PagerNumber Like '" & Replace(PagerNumber.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(JobTitle.Text) And Trim(JobTitle.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "JobTitle Like '" & Replace(JobTitle.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And JobTitle Like '" & Replace(JobTitle.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(NickName.Text) And Trim(NickName.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "NickName Like '" & Replace(NickName.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And NickName Like '" & Replace(NickName.Text, "'", "''") & "%'"
            End If
        End If

        ' HumanResourceManager is an exact match on the selected item's text.
        If Not IsNothing(HumanResourceManager.SelectedItem) Then
            If Trim(HumanResourceManager.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "HumanResourceManager = '" & Trim(Replace(HumanResourceManager.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And HumanResourceManager = '" & Trim(Replace(HumanResourceManager.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' The start date was already checked by IsDate, but the raw typed text is used as a Like
        ' prefix, not a parsed date. The match therefore depends on how the column's values read
        ' as text, and 3/1 matches only values whose text starts with those characters.
        If Not IsNothing(StartDate.Text) And Trim(StartDate.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "StartDate Like '" & Replace(StartDate.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And StartDate Like '" & Replace(StartDate.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(VIP.SelectedItem) Then
            If Trim(VIP.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "VIP = '" & Trim(Replace(VIP.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And VIP = '" & Trim(Replace(VIP.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Not IsNothing(CorporateID.Text) And Trim(CorporateID.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "CorporateID Like '" & Replace(CorporateID.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And CorporateID Like '" & Replace(CorporateID.Text, "'", "''") & "%'"
            End If
        End If

        ' The WebAccess box searches the WebAccessID column.
        If Not IsNothing(WebAccess.Text) And Trim(WebAccess.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "WebAccessID Like '" & Replace(WebAccess.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And WebAccessID Like '" & Replace(WebAccess.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(CostCenter.SelectedItem) Then
            If Trim(CostCenter.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "CostCenter = '" & Trim(Replace(CostCenter.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And CostCenter = '" & Trim(Replace(CostCenter.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' ACD is a free-text prefix match, while DefaultGroup and the lists after it use exact
        ' matches.
        If Not IsNothing(ACD.Text) And Trim(ACD.Text) <> "" Then
            If Len(MyFilter) < 1 Then
                MyFilter = "ACD Like '" & Replace(ACD.Text, "'", "''") & "%'"
            Else
                MyFilter = MyFilter & " And ACD Like '" & Replace(ACD.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(DefaultGroup.SelectedItem) Then
            If Trim(DefaultGroup.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "DefaultGroup = '" & Trim(Replace(DefaultGroup.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And DefaultGroup = '" & Trim(Replace(DefaultGroup.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If
        If Not IsNothing(DefaultLanguage.SelectedItem) Then
            If Trim(DefaultLanguage.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "DefaultLanguage = '" & Trim(Replace(DefaultLanguage.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And DefaultLanguage = '" & Trim(Replace(DefaultLanguage.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If
        If Not IsNothing(ProfileStatus.SelectedItem) Then
            If Trim(ProfileStatus.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "ProfileStatus = '" & Trim(Replace(ProfileStatus.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And ProfileStatus = '" & Trim(Replace(ProfileStatus.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If
        ' DefaultConsole is the last clause. The order of the blocks sets the order of clauses in
        ' the stored string but not which rows match, since all clauses are joined by And.
        If Not IsNothing(DefaultConsole.SelectedItem) Then
            If Trim(DefaultConsole.SelectedItem.Text) <> "" Then
                If Len(MyFilter) < 1 Then
                    MyFilter = "DefaultConsole = '" & Trim(Replace(DefaultConsole.SelectedItem.Text, "'", "''")) & "'"
                Else
                    MyFilter = MyFilter & " And DefaultConsole = '" & Trim(Replace(DefaultConsole.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If


        ' With no field filled in, the always-true condition 1=1 is stored, so the criteria are
        ' never empty and every row qualifies.
        If Len(MyFilter) = 0 Then MyFilter = "1=1"
        ' Remove before Add replaces any earlier search's criteria. The new string is in the
        ' session before BindData is called.
        Session.Remove("AgentSearchCriteria")
        Session.Add("AgentSearchCriteria", MyFilter)

        ' A new search drops the remembered grid page and highlighted agent, so neither is carried
        ' over from a previous search.
        Session.Remove("AgentsPageIndex")
        Session.Remove("HighlightedAgentID")
        ' The grid is set back to its first page before binding. A page index left from a longer
        ' earlier result could exceed the new page count, which a DataGrid rejects.
        DataGrid1.CurrentPageIndex = 0

        ' BindData is called once, after the session holds the new criteria and the paging state
        ' is reset.
        BindData()

        ' Exit Sub keeps a successful run from falling through into the handler label below.
        Exit Sub

' Trapped errors land here and the error text is shown as a message.
MyErrorHandler:
        ' Double quotes in the error text are doubled and line breaks are replaced with spaces, so
        ' the description stays inside one VBScript string literal on one line. The critical icon
        ' sets these messages apart from the informational date message.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"


    End Sub

End Class
