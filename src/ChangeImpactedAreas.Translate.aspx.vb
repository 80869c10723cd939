' Localizes the change request's impacted-area page and keeps its form input in session state
' between requests. Translate fills each control's caption from the application-wide store, using
' a key made of the session's language name, a space and an English phrase. LoadToolTips sets
' fixed English hover hints only when that language is "English". SaveDirtyData copies the current
' dropdown selections and text fields into session entries whose names start with
' "ChangeImpactedArea", where they remain available to later requests.
Option Explicit On
Imports System.Resources
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic
Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page
#Region "Member Variables"
#End Region

#Region "Translate/Localization"
    ''' <summary>
    ''' Each lookup joins Session("Language"), a space and a phrase, so a language value of
    ''' "English" gives the key "English Impacted Areas". A missing key returns Nothing, which CType
    ''' passes through as a Nothing string, so the control shows no text instead of raising an
    ''' error.
    ''' </summary>
    Private Sub Translate()
        ImpactedAreasLabel.Text = CType(Application(Session("Language") & " Impacted Areas"), String)
        SearchButton.Text = CType(Application(Session("Language") & " Search"), String)
        ChangeButton.Text = CType(Application(Session("Language") & " Change"), String)
        ' The same key as the label above, so both controls show the same caption.
        ImpactedAreas.Text = CType(Application(Session("Language") & " Impacted Areas"), String)
        TasksButton.Text = CType(Application(Session("Language") & " Tasks"), String)
        ApprovalsButton.Text = CType(Application(Session("Language") & " Approvals"), String)
        AttachmentsButton.Text = CType(Application(Session("Language") & " Attachments"), String)
        Associations.Text = CType(Application(Session("Language") & " Associations"), String)
        Audit.Text = CType(Application(Session("Language") & " Audit"), String)
        Worklogs.Text = CType(Application(Session("Language") & " Worklogs"), String)
        Finances.Text = CType(Application(Session("Language") & " Finances"), String)
        IdentificationLabel.Text = CType(Application(Session("Language") & " Identification"), String)
        CompanyLabel.Text = CType(Application(Session("Language") & " Company"), String)
        BusinessUnitLabel.Text = CType(Application(Session("Language") & " Business Unit"), String)
        SiteLabel.Text = CType(Application(Session("Language") & " Site"), String)
        OrganizationLabel.Text = CType(Application(Session("Language") & " Organization"), String)
        DepartmentLabel.Text = CType(Application(Session("Language") & " Department"), String)
        StatusLabel.Text = CType(Application(Session("Language") & " Status"), String)
        DescriptionLabel.Text = CType(Application(Session("Language") & " Description"), String)
        MainConsole.Text = CType(Application(Session("Language") & " Main Console"), String)
        ChangeConsole.Text = CType(Application(Session("Language") & " Change Console"), String)
        HelpLink.Text = CType(Application(Session("Language") & " Help"), String)
        MyChangeRequests.Text = CType(Application(Session("Language") & " My Change Requests"), String)
        ' Keys follow the displayed phrase, not the control name: ChangeSettings reads "Change My
        ' Profile" and Attributes below reads "Request Fields".
        ChangeSettings.Text = CType(Application(Session("Language") & " Change My Profile"), String)
        ChangePassword.Text = CType(Application(Session("Language") & " Change My Password"), String)
        NewChangeRequest.Text = CType(Application(Session("Language") & " New Change Request"), String)
        Logout.Text = CType(Application(Session("Language") & " Logout"), String)
        SaveImpactedArea.Text = CType(Application(Session("Language") & " Save"), String)
        ClearImpactedArea.Text = CType(Application(Session("Language") & " Clear"), String)
        DeleteImpactedArea.Text = CType(Application(Session("Language") & " Delete"), String)
        Yes.Text = CType(Application(Session("Language") & " Yes"), String)
        No.Text = CType(Application(Session("Language") & " No"), String)
        Attributes.Text = CType(Application(Session("Language") & " Request Fields"), String)
    End Sub
#End Region

    ''' <summary>
    ''' Hints exist only in English. For any other language, or when the session has no language
    ''' entry (late-bound comparison treats Nothing as an empty string, so the test is False), every
    ''' tooltip keeps whatever value it already had.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Changes."
            ChangeButton.ToolTip = "Click here to Create/View/Modify/Delete Changes."
            ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            TasksButton.ToolTip = "Click here to Create/View/Modify/Delete  Tasks for this Change."
            ApprovalsButton.ToolTip = "Click here to Create/View/Modify/Delete Approvals for this Change."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Change."
            Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Change."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Change."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Change."
            Audit.ToolTip = "Click here to View the Audit history for this Change."
            'Form Fields
            DBID.ToolTip = "This is the unique identifier for this Impacted Area."
            ' The dropdown fields carry their hint on the label. DBID above, and Description and
            ' the date and login fields below, carry it on the input control itself.
            CompanyLabel.ToolTip = "This is the Company for the Impacted Area"
            BusinessUnitLabel.ToolTip = "This is the Business Unit for the Impacted Area"
            SiteLabel.ToolTip = "This is the Site for the Impacted Area"
            DepartmentLabel.ToolTip = "This is the Department for the Impacted Area."
            OrganizationLabel.ToolTip = "This is the Organization for the Impacted Area"
            StatusLabel.ToolTip = "This is the Status for the Impacted Area"
            Description.ToolTip = "This is the Description for the Impacted Area"
            CreateDate.ToolTip = "This is the Create Date for this Impacted Area"
            Submitter.ToolTip = "This is the login id that created this Impacted Area"
            LastModifiedBy.ToolTip = "This is the login id that last modified this Impacted Area"
            LastModifiedDate.ToolTip = "This is the date that this Impacted Area was last modified"
            'Buttons
            SaveImpactedArea.ToolTip = "Click here to  Save this Impacted Area"
            ClearImpactedArea.ToolTip = "Click here to clear the  Impacted Area"
            DeleteImpactedArea.ToolTip = "Click here to delete the Impacted Area"
        End If
    End Sub
    ''' <summary>
    ''' Each entry is removed and then added again, so the session always holds the value from this
    ''' request. Dropdowns store the display text of the selected item, not its value, so any
    ''' restore code must match on text.
    ''' </summary>
    Private Sub SaveDirtyData()
        ' Only when Tracing holds exactly the string "False" does a runtime error jump to L0. The
        ' method then ends quietly, keeping the entries already written while later entries keep
        ' their older values. In every other case, including a missing Tracing entry, errors
        ' propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' A dropdown with no selection, such as an empty list, leaves its earlier session value
        ' untouched instead of clearing it.
        If Not IsNothing(Company.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaCompany")
            Session.Add("ChangeImpactedAreaCompany", Company.SelectedItem.Text)
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaBusinessUnit")
            Session.Add("ChangeImpactedAreaBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaSite")
            Session.Add("ChangeImpactedAreaSite", ImpactedAreaSite.SelectedItem.Text)
        End If
        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaDepartment")
            Session.Add("ChangeImpactedAreaDepartment", Department.SelectedItem.Text)
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaOrganization")
            Session.Add("ChangeImpactedAreaOrganization", Organization.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ChangeImpactedAreaStatus")
            Session.Add("ChangeImpactedAreaStatus", Status.SelectedItem.Text)
        End If
        ' For the standard Web controls, Text returns an empty string rather than Nothing. These
        ' checks therefore normally pass, and an empty box overwrites the saved value with "".
        If Not IsNothing(Description.Text) Then
            Session.Remove("ChangeImpactedAreaDescription")
            Session.Add("ChangeImpactedAreaDescription", Description.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("ChangeImpactedAreaCreateDate")
            Session.Add("ChangeImpactedAreaCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("ChangeImpactedAreaSubmitter")
            Session.Add("ChangeImpactedAreaSubmitter", Submitter.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("ChangeImpactedAreaLastModifiedDate")
            Session.Add("ChangeImpactedAreaLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("ChangeImpactedAreaLastModifiedBy")
            Session.Add("ChangeImpactedAreaLastModifiedBy", LastModifiedBy.Text)
        End If
        ' DBID is saved last. If an earlier step fails while errors are suppressed, the stored
        ' identifier can still belong to a previously saved record.
        If Not IsNothing(DBID.Text) Then
            Session.Remove("ChangeImpactedAreaDBID")
            Session.Add("ChangeImpactedAreaDBID", DBID.Text)
        End If
' Jump target for the suppressed-error path, which falls straight through to the end of the
' method.
L0:
    End Sub

End Class
