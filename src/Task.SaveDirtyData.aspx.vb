' Keeps what the user has typed into the Task form across navigation, so the form can be filled in
' again later. LoadToolTip sets help text on the labels and inputs. SearchButton_Click calls
' SaveDirtyData, which copies each control's current text or selected item text into session keys
' that start with "Task", and then sends the browser to the search page. ClearDirtyData hands the
' clearing step to a bizClass instance. Each routine installs a silent error handler only when
' Session("Tracing") holds "False", so the same page can either swallow errors or let them surface
' while tracing.
Imports System.Data.SqlClient

Partial Public Class Task
    Inherits System.Web.UI.Page

#Region " Page Rendering "

    ''' <summary>
    ''' Tooltips are assigned only when the session language is exactly "English". For any other
    ''' value every control keeps the tooltip it already has, so a new language needs its own branch
    ''' here.
    ''' </summary>
    Private Sub LoadToolTip()

        ' The comparison is late-bound on the session object. A missing "Language" entry simply
        ' skips the block and raises no error.
        If Session("Language") = "English" Then

            ' For each web control set the ToolTip based on Session("Language")
            ' If language changes tooltips must be made to change as well.

            PriorityLabel.ToolTip = "Please select a Priority"
            ' Product, Version, Platform and Database are shown to the user as Tier 1 to Tier 4.
            ' SaveDirtyData stores them under the keys TaskTier1 to TaskTier4.
            ProductLabel.ToolTip = "Please select the Tier 1"
            VersionLabel.ToolTip = "Please select the Tier 2"
            Platformlabel.ToolTip = "Please select the Tier 3"
            DatabaseLabel.ToolTip = "Please select the Tier 4"
            Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
            ContactInformation.ToolTip = "Please enter information about the person requesting service"
            Summary.ToolTip = "Please enter the Summary of this Task. Be brief and to the point, more information can be added in the Worklog."
            ContactID.ToolTip = "Please select a Contact"
            FirstName.ToolTip = "Please enter the First Name of the Contact"
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            LastName.ToolTip = "Please enter the Last Name of the Contact"
            Address.ToolTip = "Please enter the Address of the Contact"
            Phone.ToolTip = "Please enter the Phone Number of the Contact"
            City.ToolTip = "Please enter the City of the Contact"
            EMail.ToolTip = "Please enter the E-Mail of the Contact"
            State.ToolTip = "Please enter the State or Province of the Contact"
            Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
            YesDeleteTaskButton.ToolTip = "Click here to confirm you want to delete the current Task"
            NoDeleteTaskButton.ToolTip = "Click here to not delete the current Task"
            SearchButton.ToolTip = "Click here to Search for Tasks"
            SummaryLabel.ToolTip = "Please enter an Task Summary"
            ' ContactInformation was already given a tooltip above. Because this assignment comes
            ' later, this text is the one the control ends up with.
            ContactInformation.ToolTip = "Please enter the information about the person requesting this Task"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Task"
            Categorizationlabel.ToolTip = "Information about how the Task has been Categorized"
            Priority.ToolTip = "Please select a Priority"
            CompanyDropDownList.ToolTip = "Please select a Company for this Task"
            AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"

        End If

    End Sub

#End Region

#Region " Page Events "


    ''' <summary>
    ''' Fires on a postback from the Search button. The form is saved first so that coming back from
    ''' the search page can restore it.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        ' With tracing off, any runtime error jumps to the empty handler and the click does
        ' nothing visible. With tracing on, the error reaches ASP.NET.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Save the data into a session object
        SaveDirtyData()

        ' SaveDirtyData has to run before this line, because the redirect ends the current
        ' response and no later code on the page takes effect.
        Response.Redirect("TaskSearch.aspx")

        Exit Sub

' The handler is empty on purpose, so errors are swallowed here. If SaveDirtyData fails with its
' own handler active, it returns normally and the redirect still happens.
ErrorHandler:
    End Sub

#End Region

#Region " Page Functions "

    ''' <summary>
    ''' Copies every form field into session state, one key per field. Text boxes store their Text.
    ''' Drop-down lists store the display text of the selected item, not its value, so any code that
    ''' restores the form must match list items by text. Each key is removed and then added again so
    ''' that it holds only the latest value.
    ''' </summary>
    Private Sub SaveDirtyData()

        ' If an error occurs partway through, the keys written before the failing control stay
        ' updated and the later keys keep their old values.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'get values from the controls...this way we can populate the controls with the previous values

        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("TaskContactID")
            Session.Add("TaskContactID", ContactID.SelectedItem.Text)
        End If

        If Not IsNothing(FirstName.Text) Then
            Session.Remove("TaskFirstName")
            Session.Add("TaskFirstName", FirstName.Text)
        End If

        If Not IsNothing(LastName.Text) Then
            Session.Remove("TaskLastName")
            Session.Add("TaskLastName", LastName.Text)
        End If

        If Not IsNothing(Phone.Text) Then
            Session.Remove("TaskPhone")
            Session.Add("TaskPhone", Phone.Text)
        End If

        If Not IsNothing(EMail.Text) Then
            Session.Remove("TaskEmail")
            Session.Add("TaskEmail", EMail.Text)
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("TaskCompany")
            Session.Add("TaskCompany", CompanyDropDownList.SelectedItem.Text)
        End If

        If Not IsNothing(Address.Text) Then
            ' The key removed here is spelled differently from the key added on the next line.
            ' "TaskAddress" is therefore never removed before the add, and any code that reads the
            ' address must use "TaskAddress".
            Session.Remove("TaskAddressl")
            Session.Add("TaskAddress", Address.Text)
        End If

        If Not IsNothing(City.Text) Then
            Session.Remove("TaskCity")
            Session.Add("TaskCity", City.Text)
        End If

        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("TaskState")
            Session.Add("TaskState", State.SelectedItem.Text)
        End If

        If Not IsNothing(Zip.Text) Then
            Session.Remove("TaskZip")
            Session.Add("TaskZip", Zip.Text)
        End If

        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            Session.Remove("TaskAsset")
            Session.Add("TaskAsset", AssetDropDownList.SelectedItem.Text)
        End If

        ' DBID is saved as text just like the other fields, so whatever is displayed is what gets
        ' restored.
        If Not IsNothing(DBID.Text) Then
            Session.Remove("TaskDBID")
            Session.Add("TaskDBID", DBID.Text)
        End If

        If Not IsNothing(ChangeRequestID.SelectedItem) Then
            Session.Remove("TaskChangeRequestID")
            Session.Add("TaskChangeRequestID", ChangeRequestID.SelectedItem.Text)
        End If

        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("TaskStatus")
            Session.Add("TaskStatus", Status.SelectedItem.Text)
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("TaskSLA")
            Session.Add("TaskSLA", SLA.SelectedItem.Text)
        End If

        If Not IsNothing(Sequence.Text) Then
            Session.Remove("TaskSequence")
            Session.Add("TaskSequence", Sequence.Text)
        End If

        If Not IsNothing(Summary.Text) Then
            Session.Remove("TaskSummary")
            Session.Add("TaskSummary", Summary.Text)
        End If

        ' The Tier keys keep the positional naming shown in the tooltips, so renaming a control
        ' does not change which key it uses.
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("TaskTier1")
            Session.Add("TaskTier1", Product.SelectedItem.Text)
        End If

        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("TaskTier2")
            Session.Add("TaskTier2", Version.SelectedItem.Text)
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("TaskTier3")
            Session.Add("TaskTier3", Platform.SelectedItem.Text)
        End If

        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("TaskTier4")
            Session.Add("TaskTier4", Database.SelectedItem.Text)
        End If

        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("TaskPriority")
            Session.Add("TaskPriority", Priority.SelectedItem.Text)
        End If

        If Not IsNothing(Risk.SelectedItem) Then
            Session.Remove("TaskRisk")
            Session.Add("TaskRisk", Risk.SelectedItem.Text)
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("TaskImpact")
            Session.Add("TaskImpact", Impact.SelectedItem.Text)
        End If

        If Not IsNothing(ImplementorGroup.SelectedItem) Then
            Session.Remove("TaskImplementorGroup")
            Session.Add("TaskImplementorGroup", ImplementorGroup.SelectedItem.Text)
        End If

        If Not IsNothing(Implementor.SelectedItem) Then
            Session.Remove("TaskImplementor")
            Session.Add("TaskImplementor", Implementor.SelectedItem.Text)
        End If

        If Not IsNothing(ImplementorManager.SelectedItem) Then
            Session.Remove("TaskImplementorManager")
            Session.Add("TaskImplementorManager", ImplementorManager.SelectedItem.Text)
        End If

        If Not IsNothing(CompletionDate.Text) Then
            Session.Remove("TaskCompletionDate")
            Session.Add("TaskCompletionDate", CompletionDate.Text)
        End If

        If Not IsNothing(CompletionType.SelectedItem) Then
            Session.Remove("TaskCompletionType")
            Session.Add("TaskCompletionType", CompletionType.SelectedItem.Text)
        End If

        If Not IsNothing(Duration.Text) Then
            Session.Remove("TaskDuration")
            Session.Add("TaskDuration", Duration.Text)
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("TaskBusinessUnit")
            Session.Add("TaskBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        If Not IsNothing(TaskSite.SelectedItem) Then
            Session.Remove("TaskSite")
            Session.Add("TaskSite", TaskSite.SelectedItem.Text)
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("TaskOrganization")
            Session.Add("TaskOrganization", Organization.SelectedItem.Text)
        End If

        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("TaskDepartment")
            Session.Add("TaskDepartment", Department.SelectedItem.Text)
        End If

        If Not IsNothing(StartDate.Text) Then
            Session.Remove("TaskStartDate")
            Session.Add("TaskStartDate", StartDate.Text)
        End If

        If Not IsNothing(StatusReason.SelectedItem) Then
            Session.Remove("TaskStatusReason")
            Session.Add("TaskStatusReason", StatusReason.SelectedItem.Text)
        End If

        ' Audit fields such as modifier, dates and submitter are saved as well, so the restored
        ' form shows the same record details it showed before.
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("TaskLastModifiedBy")
            Session.Add("TaskLastModifiedBy", LastModifiedBy.Text)
        End If

        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("TaskLastModifiedDate")
            Session.Add("TaskLastModifiedDate", LastModifiedDate.Text)
        End If

        If Not IsNothing(Submitter.Text) Then
            Session.Remove("TaskSubmitter")
            Session.Add("TaskSubmitter", Submitter.Text)
        End If

        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("TaskCreateDate")
            Session.Add("TaskCreateDate", CreateDate.Text)
        End If

        ' Exit Sub keeps a successful run from falling through into the handler label.
        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The page itself does not touch the Task* session keys here. That work is delegated to the
    ''' business object.
    ''' </summary>
    Private Sub ClearDirtyData()

        ' Works the same way as in SaveDirtyData. Only the value "False" turns on the silent
        ' handler.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim bizObject As New bizClass

        ' Dispose is called only after ClearTaskDirtyData returns normally. If the call raises an
        ' error while the handler is active, control jumps to the handler and this object is never
        ' disposed.
        bizObject.ClearTaskDirtyData()

        bizObject.Dispose()

        Exit Sub

' An empty handler again, so a failed clear gives the caller no signal.
ErrorHandler:
    End Sub

#End Region

End Class
