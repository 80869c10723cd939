' Builds the screen for one impacted area of a problem: it sets captions and tooltips for the
' current language and copies the form's field values into session state. Captions come from
' application state, looked up by the session's language name followed by a fixed English phrase.
' Tooltips are fixed English strings. SaveDirtyData reads the current control values and writes
' each one under a session key that begins with "ProblemImpactedArea". The methods share no state
' except Session("Language") and the page's controls.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Crystal = CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports ADODB

Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the class bind to these controls' events with Handles
    ''' clauses.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents ProblemButton As System.Web.UI.WebControls.Button
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents MyProblemsRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewProblemRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
#End Region

#Region " Methods "


#Region " ToolTips - Method to load tooltips."

    ''' <summary>
    ''' Sets tooltips that explain each navigation button and form field.
    ''' </summary>
    Private Sub LoadToolTips()

        'If the user changes the language, change the ToolTip values.
        If Session("Language") <> "English" Then
            SearchButton.ToolTip = "Click here to Search for Problems."
            ProblemButton.ToolTip = "Click here to Create/View/Modify/Delete Problems."
            ImpactedAreas.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Problem."
            Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Problem."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Problem."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Problem."
            Audit.ToolTip = "Click here to View the Audit history for this Problem."
            DBID.ToolTip = "This is the unique identifier for this Impacted Area."
            CompanyLabel.ToolTip = "This is the Company for the Impacted Area"
            BusinessUnitLabel.ToolTip = "This is the Business Unit for the Impacted Area"
            SiteLabel.ToolTip = "This is the Site for the Impacted Area"
            DepartmentLabel.ToolTip = "This is the Department for the Impacted Area."
            OrganizationLabel.ToolTip = ("This is the Organization for the Impacted Area")
            StatusLabel.ToolTip = ("This is the Status for the Impacted Area")
            Description.ToolTip = ("This is the Description for the Impacted Area")
            CreateDate.ToolTip = "This is the Create Date for this Impacted Area"
            Submitter.ToolTip = "This is the login id that created this Impacted Area"
            LastModifiedBy.ToolTip = "This is the login id that last modified this Impacted Area"
            LastModifiedDate.ToolTip = "This is the date that this Impacted Area was last modified"
            SaveImpactedArea.ToolTip = "Click here to  Save this Impacted Area"
            ClearImpactedArea.ToolTip = "Click here to clear the  Impacted Area"
            DeleteImpactedArea.ToolTip = "Click here to delete the Impacted Area"


        End If

    End Sub

#End Region

#Region " Translate - Method to change the text on the screen to support other languages."
    ''' <summary>
    ''' Sets each caption by building a key from the session language, a space and a fixed phrase,
    ''' then reading that key from application state. For example, the language "French" gives the
    ''' key "French Search" for SearchButton. A key missing from application state returns Nothing,
    ''' so that caption renders empty; it does not fall back to English.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ProblemButton.Text = Application.Item(Session("Language") & " Problem")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        ' All three form buttons use generic phrases ("Save", "Clear", "Delete"), so they share
        ' translations with any other screen that uses the same keys.
        SaveImpactedArea.Text = Application.Item(Session("Language") & " Save")
        ClearImpactedArea.Text = Application.Item(Session("Language") & " Clear")
        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Delete")
        ' Yes and No appear to serve a confirmation prompt, and they are translated along with the
        ' other captions.
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description")

        ' The navigation links use the same key scheme. The phrase must match the stored key
        ' exactly, including the singular "New Problem Request".
        MyProblemsRequests.Text = Application.Item(Session("Language") & " My Problem Requests")
        NewProblemRequests.Text = Application.Item(Session("Language") & " New Problem Request")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub
#End Region

#Region " SaveDirtyData - Method to save any existing ProblemImpactedArea data not yet saved to the database."

    ''' <summary>
    ''' Copies every field on the form into session state under a "ProblemImpactedArea" key, so the
    ''' values can be read back on a later request.
    ''' </summary>
    Private Sub SaveDirtyData()

        ' Error trapping is switched on only when Session("Tracing") holds the string "False". In
        ' that case, a runtime error jumps to ErrorHandler, silently skipping the remaining
        ' copies. Any other value, including a missing entry, lets errors propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' For each drop-down list, the displayed text of the selected item is stored, not its
        ' Value. A list with no selection is skipped, so any value already in session for that
        ' field stays as it was.
        If IsNothing(Company.SelectedItem) = False Then
            ' The key is removed before it is added again, so each session key holds only the
            ' current value.
            Session.Remove("ProblemImpactedAreaCompany")
            Session.Add("ProblemImpactedAreaCompany", Company.SelectedItem.Text)
        End If

        If IsNothing(BusinessUnit.SelectedItem) = False Then
            Session.Remove("ProblemImpactedAreaBusinessUnit")
            Session.Add("ProblemImpactedAreaBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        If IsNothing(ImpactedAreaSite.SelectedItem) = False Then
            Session.Remove("ProblemImpactedAreaSite")
            Session.Add("ProblemImpactedAreaSite", ImpactedAreaSite.SelectedItem.Text)
        End If

        If IsNothing(Department.SelectedItem) = False Then
            Session.Remove("ProblemImpactedAreaDepartment")
            Session.Add("ProblemImpactedAreaDepartment", Department.SelectedItem.Text)
        End If

        If IsNothing(Organization.SelectedItem) = False Then
            Session.Remove("ProblemImpactedAreaOrganization")
            Session.Add("ProblemImpactedAreaOrganization", Organization.SelectedItem.Text)
        End If

        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("ProblemImpactedAreaStatus")
            Session.Add("ProblemImpactedAreaStatus", Status.SelectedItem.Text)
        End If

        ' A TextBox's Text is an empty string rather than Nothing when blank. This check therefore
        ' passes even for an empty field, and the empty string replaces whatever was stored
        ' before.
        If IsNothing(Description.Text) = False Then
            Session.Remove("ProblemImpactedAreaDescription")
            Session.Add("ProblemImpactedAreaDescription", Description.Text)
        End If

        ' The dates are stored as the literal text of their text boxes, without any parsing or
        ' validation.
        If IsNothing(CreateDate.Text) = False Then
            Session.Remove("ProblemImpactedAreaCreateDate")
            Session.Add("ProblemImpactedAreaCreateDate", CreateDate.Text)
        End If

        If IsNothing(Submitter.Text) = False Then
            Session.Remove("ProblemImpactedAreaSubmitter")
            Session.Add("ProblemImpactedAreaSubmitter", Submitter.Text)
        End If

        If IsNothing(LastModifiedDate.Text) = False Then
            Session.Remove("ProblemImpactedAreaLastModifiedDate")
            Session.Add("ProblemImpactedAreaLastModifiedDate", LastModifiedDate.Text)
        End If

        If IsNothing(LastModifiedBy.Text) = False Then
            Session.Remove("ProblemImpactedAreaLastModifiedBy")
            Session.Add("ProblemImpactedAreaLastModifiedBy", LastModifiedBy.Text)
        End If

        ' DBID is stored as text like the other fields, so code that reads it back receives a
        ' string.
        If IsNothing(DBID.Text) = False Then
            Session.Remove("ProblemImpactedAreaDBID")
            Session.Add("ProblemImpactedAreaDBID", DBID.Text)
        End If

' Normal execution also falls through to this label. Because nothing follows it, a trapped error
' ends the method quietly with some fields copied and others not.
ErrorHandler:

    End Sub


#End Region

#End Region

End Class
