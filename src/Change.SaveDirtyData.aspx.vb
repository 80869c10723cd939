' Sets English hover text on the Change page's buttons, caption labels and input fields, and
' copies the page's current form values into session state under keys that start with "Change".
' Both methods belong to the partial page class and work only on its controls and on the user's
' session; neither returns a value, and neither reads what the other writes. LoadToolTip acts only
' when the session language is English. SaveDirtyData stores each list's selected display text and
' each text control's text. Whether its errors are swallowed or passed on depends on the session
' "Tracing" value.
Imports System.Drawing
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Util

Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each line assigns the control's ToolTip property, which the browser shows as hover text.
    ''' These are plain property sets, so where a control is assigned more than once the last
    ''' assignment in this method is the text the user sees.
    ''' </summary>
    Private Sub LoadToolTip()
        ' The session entry is compared late-bound against the literal "English", so the match is
        ' exact and case-sensitive. Any other language value, or no entry at all, skips every
        ' assignment and leaves whatever tooltips the page markup already set.
        If Session("Language") = "English" Then
            'Command Buttons
            SearchButton.ToolTip = "Click here to Search for Changes."
            ' Button tooltips describe the sub-area each button opens for the current Change, such
            ' as impacted areas, tasks, approvals, worklogs, finances, associations, attachments
            ' and audit history.
            ChangeButton.ToolTip = "Click here to Create, View, Modify or Delete Changes."
            ImpactedAreas.ToolTip = "Click here to Create, View, Modify or Delete  Impacted Areas."
            TasksButton.ToolTip = "Click here to Create, View, Modify or Delete  Tasks for this Change."
            ApprovalsButton.ToolTip = "Click here to Create, Approve or Reject Approvals for this Change."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Change."
            Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Change."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Change."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Change."
            Audit.ToolTip = "Click here to View the Audit history for this Change."
            'Change Detail ToolTips
            ChangeID.ToolTip = "Current Change ID"
            ' Most detail tooltips go on the caption labels (PriorityLabel, TypeLabel and so on)
            ' rather than on the selection lists, so the hover text shows over the caption and not
            ' over the list itself.
            PriorityLabel.ToolTip = "Please select a Priority"
            TypeLabel.ToolTip = "Please select a Change Type"
            RiskLabel.ToolTip = "Please select a Risk Level for this Change"
            ImpactLabel.ToolTip = "Please select an Impact Level for this Change"
            UrgencyLabel.ToolTip = "Please select an Urgency for this Change"
            SLALabel.ToolTip = "Please select an SLA for this Change"
            Summary.ToolTip = "Please enter the Summary of this Change. Be brief and to the point, more information can be added in the Worklog."
            CompletionType.ToolTip = "Please enter the description of the Resolution of the Change."
            StatusLabel.ToolTip = "Please select a Status"
            StatusReasonLabel.ToolTip = "Please select a Status Reason"
            ApprovalStatusLabel.ToolTip = "Please select an Approval Status"
            ApprovalPhaseLabel.ToolTip = "Please select an Approval Phase"
            ' The Product, Version, Platform and Database captions are shown to the user as Tier 1
            ' to Tier 4, so this wording does not match the control names.
            ProductLabel.ToolTip = "Please select the Tier 1"
            VersionLabel.ToolTip = "Please select the Tier 2"
            Platformlabel.ToolTip = "Please select the Tier 3"
            DatabaseLabel.ToolTip = "Please select the Tier 4"
            SequenceLabel.ToolTip = "Please select a Sequence for this Change"
            ' Duration's hover text says it is measured in business hours between start and
            ' resolution, but nothing in this method computes that value.
            Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
            ' ContactInformation is assigned again further down, and that later sentence replaces
            ' this one.
            ContactInformation.ToolTip = "Please enter information about the person requesting service"
            ChangeManagerLabel.ToolTip = "Please select a Change Manager for this Change"
            ImplementorLabel.ToolTip = "Please select an Implementor for this Change"
            ImplementorGroupLabel.ToolTip = "Please select an Implementor Group for this Change"
            'Assignment ToolTips
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this Change"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this Change"
            ' Submitter is also assigned again further down, so this text never reaches the user
            ' while the later assignment remains.
            Submitter.ToolTip = "The person whom originally created the Change"
            Assign.ToolTip = "Please select the Group to Assign to this Change"
            'Contact Tool Tips
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            BusinessUnitLabel.ToolTip = "Please select the Business Unit for the Contact"
            SiteLabel.ToolTip = "Please select the Site for this Contact"
            OrganizationLabel.ToolTip = "Please select the Organization for this Contact"
            DepartmentLabel.ToolTip = "Please select the Department for this Contact"
            ContactIDLabel.ToolTip = "Please select a Contact"
            FirstName.ToolTip = "Please enter the First Name of the Contact"
            LastName.ToolTip = "Please enter the Last Name of the Contact"
            Address.ToolTip = "Please enter the Address of the Contact"
            Phone.ToolTip = "Please enter the Phone Number of the Contact"
            City.ToolTip = "Please enter the City of the Contact"
            EMail.ToolTip = "Please enter the E-Mail of the Contact"
            StateLabel.ToolTip = "Please enter the State or Province of the Contact"
            Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
            'Contact Buttons and Box ToolTips
            CompanyDropDownList.ToolTip = "Please select a Company for this Change"
            AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
            'Command Button ToolTips
            YesButton.ToolTip = "Click here to confirm you want to delete the current Change"
            NoButton.ToolTip = "Click here to not delete the current Change"
            ' SearchButton already got nearly the same text at the top of this method; this later
            ' assignment wins, so it is the version without the trailing period that shows.
            SearchButton.ToolTip = "Click here to Search for Changes"        'Detail Page Field Tool Tips

            Sequence.ToolTip = "Enter the Sequence of the Change Request. This sequences Change Requests for Projects."
            ContactInformation.ToolTip = "Please enter the information about the person requesting this Change"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Change"
            Categorizationlabel.ToolTip = "Information about how the Change has been Categorized"
            PlannedDurationLabel.ToolTip = "This is the estimated duration for the Change"
            PlannedEndDate.ToolTip = "This is the planned end date for the Change"
            PlannedStartDate.ToolTip = "This is the planned start date for the Change"
            ActualDuration.ToolTip = "This is the actual duration for the Change"
            ActualEndDate.ToolTip = "This is the actual end date for the Change"
            ActualStartDate.ToolTip = "This is the actual start date for the Change"
            CompletionDate.ToolTip = "This is the completion date for this Change"
            CreateDate.ToolTip = "This is the Create Date for this Change"
            Submitter.ToolTip = "This is the Submitter for this Change"
            LastModifiedBy.ToolTip = "This is the Last Modified By for this Change"
            LastModifiedDate.ToolTip = "This is the Last Modified Date for this Change"

        End If
    End Sub


    ''' <summary>
    ''' Copies each form control's current value into the user's session, one key per field, so the
    ''' values last past this request. Lists store SelectedItem.Text, which is the display text and
    ''' not the item's Value. Text boxes and labels store their Text. Each key is built as "Change"
    ''' plus a field name.
    ''' </summary>
    Public Sub SaveDirtyData()
        ' Only when Tracing is exactly "False" does any runtime error jump straight to L0. Fields
        ' already handled stay in the session, and later fields keep their older session values.
        ' With any other Tracing value, an error goes up to the caller instead.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        '*****************************************************************
        'populate form fields
        '*****************************************************************

        If (Not IsNothing(Status.SelectedItem)) Then
            ' The guard skips a list with nothing selected, for example an empty list where
            ' SelectedIndex is -1. In that case the key keeps whatever value an earlier call
            ' stored. Remove followed by Add leaves exactly one entry for the key.
            Session.Remove("ChangeStatus")
            Session.Add("ChangeStatus", Status.SelectedItem.Text)
        End If
        ' The standard text controls return an empty string, never Nothing, when they have no
        ' text, so this test passes. A cleared box therefore overwrites the earlier session value
        ' with "".
        If (Not IsNothing(ChangeID.Text)) Then
            Session.Remove("ChangeChangeID")
            Session.Add("ChangeChangeID", ChangeID.Text)
        End If
        ' The contact is stored by its displayed text, so any code that restores it must look the
        ' item up by text, not by value.
        If (Not IsNothing(ContactID.SelectedItem)) Then
            Session.Remove("ChangeContactID")
            Session.Add("ChangeContactID", ContactID.SelectedItem.Text)
        End If
        If (Not IsNothing(ContactID.SelectedItem)) Then
            Session.Remove("ChangeContactID")
            Session.Add("ChangeContactID", ContactID.SelectedItem.Text)
        End If
        If (Not IsNothing(FirstName.Text)) Then
            Session.Remove("ChangeFirstName")
            Session.Add("ChangeFirstName", FirstName.Text)
        End If
        If (Not IsNothing(LastName.Text)) Then
            Session.Remove("ChangeLastName")
            Session.Add("ChangeLastName", LastName.Text)
        End If
        If (Not IsNothing(Phone.Text)) Then
            Session.Remove("ChangePhone")
            Session.Add("ChangePhone", Phone.Text)
        End If
        If (Not IsNothing(EMail.Text)) Then
            Session.Remove("ChangeEMail")
            Session.Add("ChangeEMail", EMail.Text)
        End If
        If (Not IsNothing(CompanyDropDownList.SelectedItem)) Then
            Session.Remove("ChangeCompanyDropDownList")
            ' Not every key mirrors its control's name. CompanyDropDownList keeps its full name as
            ' "ChangeCompanyDropDownList", SiteDropDown becomes "ChangeSite", and
            ' AssetDropDownList becomes "ChangeAsset". Any code that reads these back must use
            ' these exact keys.
            Session.Add("ChangeCompanyDropDownList", CompanyDropDownList.SelectedItem.Text)
        End If
        If (Not IsNothing(BusinessUnit.SelectedItem)) Then
            Session.Remove("ChangeBusinessUnit")
            Session.Add("ChangeBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        If (Not IsNothing(SiteDropDown.SelectedItem)) Then
            Session.Remove("ChangeSite")
            Session.Add("ChangeSite", SiteDropDown.SelectedItem.Text)
        End If
        If (Not IsNothing(Organization.SelectedItem)) Then
            Session.Remove("ChangeOrganization")
            Session.Add("ChangeOrganization", Organization.SelectedItem.Text)
        End If
        If (Not IsNothing(Department.SelectedItem)) Then
            Session.Remove("ChangeDepartment")
            Session.Add("ChangeDepartment", Department.SelectedItem.Text)
        End If
        If (Not IsNothing(StatusReason.SelectedItem)) Then
            Session.Remove("ChangeStatusReason")
            Session.Add("ChangeStatusReason", StatusReason.SelectedItem.Text)
        End If
        If (Not IsNothing(ApprovalPhase.SelectedItem)) Then
            Session.Remove("ChangeApprovalPhase")
            Session.Add("ChangeApprovalPhase", ApprovalPhase.SelectedItem.Text)
        End If
        If (Not IsNothing(ApprovalStatus.SelectedItem)) Then
            Session.Remove("ChangeApprovalStatus")
            Session.Add("ChangeApprovalStatus", ApprovalStatus.SelectedItem.Text)
        End If
        If (Not IsNothing(AssetDropDownList.SelectedItem)) Then
            Session.Remove("ChangeAsset")
            Session.Add("ChangeAsset", AssetDropDownList.SelectedItem.Text)
        End If
        If (Not IsNothing(Address.Text)) Then
            Session.Remove("ChangeAddress")
            Session.Add("ChangeAddress", Address.Text)
        End If
        If (Not IsNothing(City.Text)) Then
            Session.Remove("ChangeCity")
            Session.Add("ChangeCity", City.Text)
        End If
        If (Not IsNothing(State.SelectedItem)) Then
            ' State is a selection list, not a text box, so it follows the skip-on-no-selection
            ' rule, while Address, City and Zip always overwrite with their text.
            Session.Remove("ChangeState")
            Session.Add("ChangeState", State.SelectedItem.Text)
        End If
        If (Not IsNothing(Zip.Text)) Then
            Session.Remove("ChangeZip")
            Session.Add("ChangeZip", Zip.Text)
        End If

        'detail fields
        If (Not IsNothing(Summary.Text)) Then
            ' Summary and completion text are free text copied as typed, with no trimming or
            ' length limit applied here.
            Session.Remove("ChangeSummary")
            Session.Add("ChangeSummary", Summary.Text)
        End If
        If (Not IsNothing(CompletionType.Text)) Then
            Session.Remove("ChangeCompletionType")
            Session.Add("ChangeCompletionType", CompletionType.Text)
        End If
        If (Not IsNothing(Product.SelectedItem)) Then
            ' The four categorization tiers are each stored on their own. Nothing here checks that
            ' a chosen Version belongs to the chosen Product, so the stored combination is
            ' whatever the lists show right now.
            Session.Remove("ChangeProduct")
            Session.Add("ChangeProduct", Product.SelectedItem.Text)
        End If
        If (Not IsNothing(Version.SelectedItem)) Then
            Session.Remove("ChangeVersion")
            Session.Add("ChangeVersion", Version.SelectedItem.Text)
        End If
        If (Not IsNothing(Platform.SelectedItem)) Then
            Session.Remove("ChangePlatform")
            Session.Add("ChangePlatform", Platform.SelectedItem.Text)
        End If
        If (Not IsNothing(Database.SelectedItem)) Then
            Session.Remove("ChangeDatabase")
            Session.Add("ChangeDatabase", Database.SelectedItem.Text)
        End If
        If (Not IsNothing(Priority.SelectedItem)) Then
            Session.Remove("ChangePriority")
            Session.Add("ChangePriority", Priority.SelectedItem.Text)
        End If
        If (Not IsNothing(Type.SelectedItem)) Then
            Session.Remove("ChangeType")
            Session.Add("ChangeType", Type.SelectedItem.Text)
        End If
        If (Not IsNothing(Risk.SelectedItem)) Then
            Session.Remove("ChangeRisk")
            Session.Add("ChangeRisk", Risk.SelectedItem.Text)
        End If
        If (Not IsNothing(Urgency.SelectedItem)) Then
            Session.Remove("ChangeUrgency")
            Session.Add("ChangeUrgency", Urgency.SelectedItem.Text)
        End If
        If (Not IsNothing(Impact.SelectedItem)) Then
            Session.Remove("ChangeImpact")
            Session.Add("ChangeImpact", Impact.SelectedItem.Text)
        End If
        If (Not IsNothing(SLA.SelectedItem)) Then
            Session.Remove("ChangeSLA")
            Session.Add("ChangeSLA", SLA.SelectedItem.Text)
        End If

        'assignment fields 
        If (Not IsNothing(AssignedToGroup.SelectedItem)) Then
            ' The assignee and the group are saved independently; this method does not check that
            ' the selected agent is a member of the selected group.
            Session.Remove("ChangeAssignedToGroup")
            Session.Add("ChangeAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If (Not IsNothing(AssignedTo.SelectedItem)) Then
            Session.Remove("ChangeAssignedTo")
            Session.Add("ChangeAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If (Not IsNothing(ChangeManager.SelectedItem)) Then
            Session.Remove("ChangeChangeManager")
            Session.Add("ChangeChangeManager", ChangeManager.SelectedItem.Text)
        End If
        If (Not IsNothing(Implementor.SelectedItem)) Then
            Session.Remove("ChangeImplementor")
            Session.Add("ChangeImplementor", Implementor.SelectedItem.Text)
        End If
        If (Not IsNothing(ImplementorGroup.SelectedItem)) Then
            Session.Remove("ChangeImplementorGroup")
            Session.Add("ChangeImplementorGroup", ImplementorGroup.SelectedItem.Text)
        End If
        If (Not IsNothing(Duration.Text)) Then
            ' The "ChangeDuration" key is written here and again in the actual section from the
            ' same control, so both writes store the same text and the final value is unchanged.
            Session.Remove("ChangeDuration")
            Session.Add("ChangeDuration", Duration.Text)
        End If
        If (Not IsNothing(Sequence.Text)) Then
            Session.Remove("ChangeSequence")
            Session.Add("ChangeSequence", Sequence.Text)
        End If
        'planned section fields
        If (Not IsNothing(PlannedDuration.Text)) Then
            ' Planned dates and durations are stored as the raw text shown in the boxes. Nothing
            ' is parsed or validated here, so any format the user typed carries straight into the
            ' session.
            Session.Remove("ChangePlannedDuration")
            Session.Add("ChangePlannedDuration", PlannedDuration.Text)
        End If
        If (Not IsNothing(PlannedEndDate.Text)) Then
            Session.Remove("ChangePlannedEndDate")
            Session.Add("ChangePlannedEndDate", PlannedEndDate.Text)
        End If
        If (Not IsNothing(PlannedStartDate.Text)) Then
            Session.Remove("ChangePlannedStartDate")
            Session.Add("ChangePlannedStartDate", PlannedStartDate.Text)
        End If
        'actual section fields
        If (Not IsNothing(ActualDuration.Text)) Then
            ' Actual duration and dates follow the same raw-text rule as the planned fields, so an
            ' empty box stores "" and replaces any date saved before.
            Session.Remove("ChangeActualDuration")
            Session.Add("ChangeActualDuration", ActualDuration.Text)
        End If
        If (Not IsNothing(ActualEndDate.Text)) Then
            Session.Remove("ChangeActualEndDate")
            Session.Add("ChangeActualEndDate", ActualEndDate.Text)
        End If
        If (Not IsNothing(Duration.Text)) Then
            Session.Remove("ChangeDuration")
            Session.Add("ChangeDuration", Duration.Text)
        End If
        If (Not IsNothing(CompletionDate.Text)) Then
            Session.Remove("ChangeCompletionDateDate")
            Session.Add("ChangeCompletionDate", CompletionDate.Text)
        End If
        If (Not IsNothing(ActualStartDate.Text)) Then
            Session.Remove("ChangeActualStartDate")
            Session.Add("ChangeActualStartDate", ActualStartDate.Text)
        End If
        If (Not IsNothing(CreateDate.Text)) Then
            ' Create date, submitter and last-modified values are copied from their displayed text
            ' like every other field, so the session holds exactly what the page shows, not values
            ' read from storage.
            Session.Remove("ChangeCreateDate")
            Session.Add("ChangeCreateDate", CreateDate.Text)
        End If
        If (Not IsNothing(Submitter.Text)) Then
            Session.Remove("ChangeSubmitter")
            Session.Add("ChangeSubmitter", Submitter.Text)
        End If
        If (Not IsNothing(LastModifiedBy.Text)) Then
            Session.Remove("ChangeLastModifiedBy")
            Session.Add("ChangeLastModifiedBy", LastModifiedBy.Text)
        End If
        If (Not IsNothing(LastModifiedDate.Text)) Then
            Session.Remove("ChangeLastModifiedDate")
            Session.Add("ChangeLastModifiedDate", LastModifiedDate.Text)
        End If

' Landing point for the error jump. Nothing follows it, so a trapped error ends the method
' silently, with no message and no record of which field failed.
L0:
    End Sub

End Class
