' Resets the problem form to a blank state for entering a new record. It first deletes the current
' user's record lock on the problem held in session, then blanks every field and disables the
' buttons that need a saved problem. It then removes the problem-related session keys and rebuilds
' the pick lists from ADODB recordsets returned by EasyAccess.biz calls. The lock delete must run
' before the session cleanup, because it reads RecordLockProblemID, which the cleanup removes.
' When the error handler is active, any failure jumps to NoInstance, skips the remaining steps,
' and closes any recordset left open.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.Mail
Imports System.Web
Imports System.Web.HttpApplicationState
Imports System.Web.UI.WebControls.Button
Imports System.Configuration.ConfigurationSettings
Imports Microsoft.VisualBasic
Imports System.Web.SessionState
Imports System.Web.Security.CryptoConfig
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Security.FormsAuthentication
Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared without a return type and never assigns a result, so callers get Nothing and use it
    ''' only for its side effects on the page and session.
    ''' </summary>
    Public Function ClearProblem()

        ' The handler is installed only when Tracing is exactly "False"; any other value lets
        ' errors propagate to the caller instead of being swallowed at NoInstance.
        If Session("Tracing") = "False" Then
            On Error GoTo NoInstance
        End If

        Dim EA
        Dim RS As ADODB.Recordset

        ' The lock is released only when a locked problem ID is in session; a non-numeric value
        ' makes CInt fail, which with the handler on skips straight to NoInstance.
        If IsNothing(Session("RecordLockProblemID")) = False Then
            Dim DeleteCriteria As String = ""
            Dim ProblemIDValue
            Dim ProblemDS

            ProblemIDValue = CInt(Session("RecordLockProblemID"))

            ' Single quotes in the login are doubled for the SQL literal, e.g. login ab'c and
            ' problem 42 give "LockOwner = 'ab''c' and EAModule = 'Problem' and EAModuleID = 42".
            DeleteCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Problem' and EAModuleID = " & ProblemIDValue

            EA = CreateObject("BizClass.NET")
            ProblemDS = EA.EADelete("RecordLock", DeleteCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EA = Nothing
        End If


        ' The lines below index item 0 of ContactID, State, Priority, Impact, Urgency, Status and
        ' others, so each of those lists must already hold at least one item or an error is
        ' raised.
        FirstName.Text = ""
        LastName.Text = ""
        ContactID.Items(0).Text = ""
        ContactID.Items(0).Value = ""
        ContactID.SelectedItem.Selected = False
        Address.Text = ""
        City.Text = ""
        Phone.Text = ""
        EMail.Text = ""
        Zip.Text = ""
        State.Items(0).Text = ""
        State.Items(0).Value = ""
        State.SelectedIndex = 0

        CompanyDropDownList.Items(0).Text = ""

        ' Each dependent list is cut down to a single placeholder here and rebuilt with real rows
        ' further down.
        BusinessUnit.Items.Clear
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = ""

        SiteDropDown.Items.Clear
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = ""

        Organization.Items.Clear
        Organization.Items.Add(" ")
        Organization.Items(0).Text = ""

        Department.Items.Clear
        Department.Items.Add(" ")
        Department.Items(0).Text = ""

        ProblemDriver.Items.Clear
        ProblemDriver.Items.Add(" ")
        ProblemDriver.Items(0).Text = ""

        AssetDropDownList.Items.Clear()
        AssetDropDownList.Items.Add(" ")

        Summary.Text = ""
        Priority.Items(0).Text = ""
        Priority.Items(0).Value = ""
        Priority.SelectedIndex = 0
        Impact.Items(0).Text = ""
        Impact.SelectedIndex = 0
        Urgency.Items(0).Text = ""
        Urgency.SelectedIndex = 0
        Status.Items(0).Text = ""
        Status.Items(0).Value = ""
        Status.SelectedIndex = 0

        StatusReason.Items.Clear
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = ""

        ' SLA is checked for items before indexing, since it is cleared and refilled later and may
        ' be empty at this point.
        If SLA.Items.Count > 0 Then
            SLA.Items(0).Text = " "
            SLA.SelectedIndex = 0
        End If

        ' Product keeps its first item only until it is cleared and reloaded below; Version,
        ' Platform and Database are emptied completely and later get one blank entry each.
        Product.Items(0).Text = " "
        Version.Items.Clear
        Platform.Items.Clear
        Database.Items.Clear

        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        CreateDate.Text = ""
        TargetResolutionDate.Text = ""

        YesReproduce.Checked = False
        NoReproduce.Checked = False

        ' These buttons act on an existing problem, so they stay disabled until a record is
        ' loaded.
        ImpactedAreasButton.Enabled = False
        Worklogs.Enabled = False
        ResolutionButton.Enabled = False
        FinancesButton.Enabled = False
        Associations.Enabled = False
        AttachmentsButton.Enabled = False
        Audit.Enabled = False

        VendorName.Text = ""
        Ticket.Text = ""
        VendorContact.Text = ""
        VendorEmail.Text = ""
        VendorPhone.Text = ""

        VendorSLA.Items(0).Text = " "
        VendorSLA.SelectedIndex = 0

        AssignedDate.Text = ""
        Sequence.Text = ""

        AssignedTo.Items(0).Text = " "
        AssignedTo.SelectedIndex = 0
        AssignedToGroup.Items(0).Text = " "
        AssignedToGroup.SelectedIndex = 0
        ProblemManager.Items(0).Text = " "
        ProblemManager.SelectedIndex = 0

        ProblemID.Text = ""
        ProblemLabel.Text = ""

        Session.Remove("RecordLockProblemID")
        Session.Remove("RecordLockProblemIDTryAndGetLock")
        Session.Remove("Priority1Redirect")
        Session.Remove("OpenProblemRedirect")
        Session.Remove("CurrentProblemID")
        Session.Remove("ProblemKnownErrorID")

        ' Captions come from Application state keyed by language plus phrase, e.g. Language
        ' "English" looks up "English Save Problem".
        SaveIncident.Text = Application(Session("Language") & " Save Problem")
        DeleteIncident.Enabled = False
        CreateKnownError.Enabled = False
        ResolveRelatedIncidents.Enabled = False
        RelateIncident.Enabled = False
        PrintIncident.Enabled = False
        CreateKB.Enabled = False
        CreateKB.Text = Application(Session("Language") & " Create Knowledge")
        YesButton.Enabled = False
        NoButton.Enabled = False

        'Load Company
        CompanyDropDownList.Items.Clear
        ' Only Agent and LDAP-Agent logins get the full company list (up to 99999 rows); other
        ' login types see just a blank entry.
        If Session("LoginType") = "Agent" or Session("LoginType") = "LDAP-Agent" then
            CompanyDropDownList.Items.Add(" ")
            EA = CreateObject("EasyAccess.biz")
            RS = EA.EAGet("Company","CompanyName","1=1",99999,"CompanyName Asc", Session("LoginType"), Session("LoginID"),Session.SessionID)
            ' MoveFirst is called only when rows exist; the loop then adds each CompanyName until
            ' EOF.
            If RS.EOF = False Then RS.MoveFirst()
            While RS.EOF = False
                CompanyDropDownList.Items.Add(RS.Fields("CompanyName").Value)
                RS.MoveNext()
            End While
            RS.Close()
            EA = Nothing
        Else
            CompanyDropDownList.Items.Add(" ")
        End If


        'Load Business Unit
        BusinessUnit.Items.Clear
        ' The placeholder at index 0 is given value 0, so a blank selection posts 0 instead of
        ' text.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        ' The counter tracks the index of the last added item, which starts at 1 because of the
        ' placeholder; rows with a null name are skipped without advancing it. For example, rows
        ' (5,"East"), (null), (9,"West") give items " "/0, East/5, West/9.
        Dim BusinessUnitCount As Integer = 0
        EA = CreateObject("EasyAccess.biz")
        ' With no company chosen yet, only business units not tied to a company (CompanyID 0 or
        ' null) are offered.
        RS = EA.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
            While RS.EOF = False
                If IsDBNull(RS.Fields("BusinessUnitName").Value) = False Then
                    BusinessUnitCount = BusinessUnitCount + 1
                    BusinessUnit.Items.Add(RS.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(BusinessUnitCount).Text = RS.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(BusinessUnitCount).Value = RS.Fields("BusinessUnitID").Value
                End If
                RS.MoveNext()
            End While
        End If
        RS.Close()
        EA = Nothing
        'Build default recordset

        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        'Load Site
        SiteDropDown.Items.Clear
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        SiteDropDown.Items(0).Value = 0

        Dim SiteCount As Integer = 0
        EA = CreateObject("EasyAccess.biz")
        ' Sites are limited to those tied to neither a business unit nor a company, using the same
        ' placeholder and counter scheme as business units.
        RS = EA.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
            While RS.EOF = False
                If IsDBNull(RS.Fields("SiteName").Value) = False Then
                    SiteCount = SiteCount + 1
                    SiteDropDown.Items.Add(RS.Fields("SiteName").Value)
                    SiteDropDown.Items(SiteCount).Text = RS.Fields("SiteName").Value
                    SiteDropDown.Items(SiteCount).Value = RS.Fields("SiteID").Value
                End If
                RS.MoveNext()
            End While
        End If
        RS.Close()
        EA = Nothing

        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", 0))
        End If


        'Load Organization
        Organization.Items.Clear
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        Dim OrganizationCount As Integer = 0
        EA = CreateObject("EasyAccess.biz")
        ' Organizations must be unassigned at the site, business unit and company levels alike.
        RS = EA.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
            While RS.EOF = False
                If IsDBNull(RS.Fields("OrganizationName").Value) = False Then
                    OrganizationCount = OrganizationCount + 1
                    Organization.Items.Add(RS.Fields("OrganizationName").Value)
                    Organization.Items(OrganizationCount).Text = RS.Fields("OrganizationName").Value
                    Organization.Items(OrganizationCount).Value = RS.Fields("OrganizationID").Value
                End If
                RS.MoveNext()
            End While
        End If
        RS.Close()
        EA = Nothing

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If


        'Load Department
        Department.Items.Clear
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        Dim DepartmentCount As Integer = 0
        EA = CreateObject("EasyAccess.biz")
        ' Departments must be unassigned at all four parent levels: company, business unit, site
        ' and organization.
        RS = EA.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
            While RS.EOF = False
                If IsDBNull(RS.Fields("DepartmentName").Value) = False Then
                    DepartmentCount = DepartmentCount + 1
                    Department.Items.Add(RS.Fields("DepartmentName").Value)
                    Department.Items(DepartmentCount).Text = RS.Fields("DepartmentName").Value
                    Department.Items(DepartmentCount).Value = RS.Fields("DepartmentID").Value
                End If
                RS.MoveNext()
            End While
        End If
        RS.Close()
        EA = Nothing

        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        Product.Items.Clear
        Product.Items.Add(" ")

        EA = CreateObject("EasyAccess.biz")
        ' Products come from categorizations for the Incident module or for no module, where the
        ' company is empty or names a group that the logged-in agent belongs to. The trailing
        ' Group by Product in the criteria text collapses duplicate product names.
        RS = EA.EAGet("Categorizations","Product","(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"),"'","''") & "'))))  Group by Product",9999,"Product Asc",Session("LoginType"),Session("LoginID"),Session.SessionID)

        If RS.EOF = False Then RS.MoveFirst()
        While RS.EOF = False
            Product.Items.Add(RS.Fields("Product").Value)
            RS.MoveNext()
        End While
        RS.Close()
        EA = Nothing


        'Build default recordset
        Version.Items.Clear
        ' Version, Platform and Database get one blank entry each, so a selection exists before a
        ' product is picked.
        Version.Items.Add(" ")

        Platform.Items.Clear
        Platform.Items.Add(" ")

        Database.Items.Clear
        Database.Items.Add(" ")

        'Load SLA
        SLA.Items.Clear
        SLA.Items.Add(" ")
        EA = CreateObject("EasyAccess.biz")
        ' The SLA list is requested for the Problem module, and only each SLAName is added, as
        ' both text and value.
        RS = EA.getSLAShortList("Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then RS.MoveFirst()
        While RS.EOF = False
            SLA.Items.Add(RS.Fields("SLAName").Value)
            RS.MoveNext()
        End While
        RS.Close()
        EA = Nothing


        'Load Assigned Group
        AssignedToGroup.Items.Clear
        AssignedToGroup.Items.Add(" ")

        EA = CreateObject("EasyAccess.biz")
        ' Inactive groups and the group named Contacts are excluded from assignment choices.
        RS = EA.EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then RS.MoveFirst()
        While RS.EOF = False
            AssignedToGroup.Items.Add(RS.Fields("GroupName").Value)
            RS.MoveNext()
        End While
        RS.Close()
        EA = Nothing

        'Load Assined To
        AssignedTo.Items.Clear
        AssignedTo.Items.Add(" ")

        EA = CreateObject("EasyAccess.biz")
        ' Each AgentID becomes both the text and the value of an AssignedTo item after the blank
        ' entry.
        RS = EA.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = False Then
            RS.MoveFirst()
            Do While Not RS.EOF
                AssignedTo.Items.Add(RS.Fields("AgentID").Value)
                RS.MoveNext()
            Loop
        End If
        RS.Close()
        EA = Nothing

        'Toolbar status reset
        DeleteIncident.Enabled = False
        ' The delete caption is reset from the same language-keyed Application entries used for
        ' the other captions.
        DeleteIncident.Text = Application(Session("Language") & " Delete Problem")

        YesButton.Enabled = False
        NoButton.Enabled = False
        ' These calls run only after every list has been rebuilt, so they act on the fully reset
        ' form.
        UnLockProblem()

        ClearDirtyData()
        ' The tooltip states the precondition for this button: an Incident must be updated first
        ' to obtain its record lock.
        RelateIncident.ToolTip = "Click here to Relate an Incident to this Problem. Please update an Incident first to get the Incident Recordlock, then this button will be enabled."
        RelateIncident.Text = "Relate Incident"

' Reached both by normal fall-through and by an error jump. RS is Nothing if the failure came
' before the first query. Otherwise the open-state bit test closes only a recordset that a failed
' loader left open, because on the normal path each loader has already closed its own.
NoInstance:
        If Not RS Is Nothing AndAlso (RS.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then RS.Close()

    End Function

End Class
