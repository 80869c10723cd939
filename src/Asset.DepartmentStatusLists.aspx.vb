' Code-behind for the asset page that refreshes dependent dropdowns, locks the edit form and moves
' between related asset pages. Each change handler builds a filter from the current selections and
' passes it to EAGet on a late-bound "EasyAccess.biz" object, which returns an ADODB recordset
' that refills the dependent list: Department fills AssignedTo, Status fills StatusReason and
' AssetClass fills AssetType. Most of the navigation handlers call SaveDirtyData and then
' redirect. CreateNewAsset_Click calls ClearDirtyData instead before it redirects. State shared
' across requests lives in Session: "Tracing" decides whether errors are swallowed, "LoggedIn"
' guards against an expired session, and flags such as "AssetLocked" and "CreateNewAsset" are set
' here for other code to read.
Imports System.Web.UI
Partial Public Class Asset
    Inherits System.Web.UI.Page

    '****************************************************************************************************
    '*
    '* Department_SelectedIndexChanged(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub Department_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged

        Dim AssignedToSave As String
        Dim objAssignedTo As ADODB.Recordset
        Dim LastContactID As String

        ' Only when Session("Tracing") is exactly "False" does a runtime error jump to ErrorTrap
        ' and end the handler silently. Any other value, including an absent entry, lets errors
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn entry means the session has expired, so the user is sent to the
            ' login page with a SessionTimeout flag.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '
        ' PopulateDepartmentsAssignedTo
        '
        ' This sub populate the dropdown with list of users
        '
        Dim intItems As Object
        Dim j As Object

        objAssignedTo = New ADODB.Recordset

        intItems = 0

        Dim Filter As Object

        ' Build filter
        If Trim(Company.SelectedItem.Text) = "" Then
            ' Each of the four hierarchy levels adds one condition. A chosen name is matched with
            ' its single quotes doubled, and a blank choice matches rows whose ID is 0 or Null.
            ' For example, Company "A's" with a blank BusinessUnit gives " CompanyName = 'A''s'
            ' and (BusinessUnitID = 0 or BusinessUnitID is Null) ...".
            Filter = " (CompanyID = 0 or CompanyID is Null) "
        Else
            Filter = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            Filter = Filter & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            Filter = Filter & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(AssetSite.SelectedItem.Text) = "" Then
            Filter = Filter & " and (SiteID = 0 or SiteID is Null) "
        Else
            Filter = Filter & " and SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Organization.SelectedItem.Text) = "" Then
            Filter = Filter & " and (OrganizationID = 0 or OrganizationID is Null) "
        Else
            Filter = Filter & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Unlike the levels above, a blank Department adds no condition, so contacts from every
        ' department under the chosen hierarchy match.
        If Trim(Department.SelectedItem.Text) <> "" Then
            Filter = Filter & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Get list of Contacts for selected Department (if it is already populated, repopulate it with the same result)
        If Not (IsNothing(Department.SelectedItem)) Then

            ' Remember existing selection if any
            If (Not IsNothing(AssignedTo.SelectedItem)) AndAlso (Trim(AssignedTo.SelectedItem.Text) <> "") Then
                ' The current assignee is kept so the reload does not lose what the user already
                ' picked.
                AssignedToSave = AssignedTo.SelectedItem.Text
            End If

            ' After the clear, the saved assignee is re-added first so it stays the visible
            ' choice. The blank entry follows so the assignment can still be cleared.
            AssignedTo.Items.Clear()
            ' Add back existing selection if any
            If Trim(AssignedToSave) <> "" Then
                ' Added first so it becomes the selected entry after the clear. The query below
                ' skips this contact so it is not listed twice.
                AssignedTo.Items.Add(AssignedToSave)
            End If

            ' When there was no prior assignee, this blank entry becomes the first item and
            ' therefore the default.
            AssignedTo.Items.Add("")

            j = CreateObject("EasyAccess.biz")
            ' Results are sorted by ContactID ascending, which puts duplicate rows next to each
            ' other. The duplicate check in the loop depends on that order.
            objAssignedTo = j.EAGet("Contact", "ContactID", Filter, 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objAssignedTo.EOF Then objAssignedTo.MoveFirst()
            Do While Not objAssignedTo.EOF
                If Not IsDBNull(objAssignedTo.Fields("ContactID").Value) Then
                    ' Since some other column like locations or divisions produces duplicate rows in the recordset
                    ' to avoid the user assigning to multiple instances of the same person, suppress consecutive duplicates

                    If LastContactID <> objAssignedTo.Fields("ContactID").Value AndAlso CType(objAssignedTo.Fields("ContactID").Value, String) <> AssignedToSave Then
                        ' Worked example: rows 5, 5, 7 with saved assignee "7". The first 5 is
                        ' added. The second 5 is skipped because LastContactID is "5". The 7 is
                        ' skipped because it is already the first item.
                        AssignedTo.Items.Add(objAssignedTo.Fields("ContactID").Value)
                    End If

                    ' LastContactID is updated for every non-null row, even a skipped one, so a
                    ' run of equal IDs keeps being suppressed.
                    LastContactID = CType(objAssignedTo.Fields("ContactID").Value, String)
                End If
                objAssignedTo.MoveNext()
            Loop
            objAssignedTo.Close()

            j = Nothing
        End If

        ' SetFocus registers client script, so focus moves to AssignedTo when the page renders.
        SetFocus(AssignedTo)

        Exit Sub

ErrorTrap:
        ' Errors end here without a message, so AssignedTo may be left partly filled.
        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* ChangePassword_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        '
        ' ChangePassword_Click
        '
        ' This event code is used for
        '  - Click an Change Password Button
        '
        ' This sub saves pending changes and goes to the change password page.
        '

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' SaveDirtyData runs before the redirect because redirecting ends this request.
        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* LockAsset()
    '*
    '****************************************************************************************************
    Public Sub LockAsset()
        '
        ' LockAsset
        '
        ' This sub disable fields to prevent modification
        '
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' Every editable asset field and all five hierarchy dropdowns are disabled, so the form is
        ' read-only for the rest of the request.
        AssetID.Enabled = False
        AssetName.Enabled = False
        BackupAssetID.Enabled = False
        Status.Enabled = False
        Impact.Enabled = False
        Comment.Enabled = False
        Location.Enabled = False
        TagNumber.Enabled = False
        ModelNumber.Enabled = False
        StatusReason.Enabled = False
        AssetClass.Enabled = False
        AssetType.Enabled = False
        SerialNumber.Enabled = False
        Version.Enabled = False
        MfgName.Enabled = False
        SupplierName.Enabled = False
        PartNumber.Enabled = False
        Supported.Enabled = False
        OwnershipType.Enabled = False
        ReceivedDate.Enabled = False
        AssignedTo.Enabled = False
        Tier1.Enabled = False
        Tier2.Enabled = False
        Tier3.Enabled = False
        Tier4.Enabled = False
        DeployedDate.Enabled = False
        AvailabilityDate.Enabled = False
        DisposalDate.Enabled = False
        AuditDate.Enabled = False
        Company.Enabled = False
        BusinessUnit.Enabled = False
        AssetSite.Enabled = False
        Organization.Enabled = False
        Department.Enabled = False

        ' The Save and Delete buttons are disabled as well, so no postback can change the locked
        ' asset.
        SaveAsset.Enabled = False
        DeleteAsset.Enabled = False

        'Indicate the asset is locked
        Session.Remove("AssetLocked")
        ' The flag is stored as the string "True", so readers must compare against that string
        ' rather than a Boolean.
        Session.Add("AssetLocked", "True")
        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* Audit_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        '
        ' Audit_Click
        '
        ' This sub is used to go to Audit Program
        '
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()

        Response.Redirect("AssetAudit.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* Status_SelectedIndexChanged(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged

        Dim objStatusReason As ADODB.Recordset

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '
        '' PopulateStatusReason Sub
        '                       
        '' This sub pop up the status reason
        '
        Dim strStatus As String
        Dim intItems As Object
        Dim bizObject As Object

        objStatusReason = New ADODB.Recordset

        intItems = 0

        ' The status text is captured before the list is cleared and used to build the
        ' StatusReason filter.
        strStatus = Status.SelectedItem.Text

        'Clear StatusReason Dropdown
        StatusReason.Items.Clear()

        'Add blank line to first item in status reason dropdown
        StatusReason.Items.Add(" ")
        ' The blank entry occupies index 0, so each reason added later lands at index 1, 2 and so
        ' on, which is what intItems counts.
        StatusReason.Items(0).Text = " "

        ' A blank status skips the query and leaves only the blank reason in the list.
        If Not IsNothing(Status.SelectedItem) And Trim(strStatus) <> "" Then

            ' Retrieve and populate StatusReason here
            intItems = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Reasons are limited to the selected status and the Asset module, with quotes in the
            ' status doubled and results sorted by reason.
            objStatusReason = bizObject.EAGet("StatusReason", "Reason", "Status = '" & Replace(strStatus, "'", "''") & "' AND EAModule = 'Asset'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objStatusReason.EOF Then

                objStatusReason.MoveFirst()
                Do While Not objStatusReason.EOF
                    If Not IsDBNull(objStatusReason.Fields("Reason").Value) Then
                        intItems = intItems + 1
                        StatusReason.Items.Add(objStatusReason.Fields("Reason").Value)
                        ' intItems matches the index of the item just added. For example, with
                        ' reasons "Broken" and "Lost" it becomes 1 and then 2, and each item's
                        ' text is set to the reason.
                        StatusReason.Items(intItems).Text = objStatusReason.Fields("Reason").Value
                    End If
                    objStatusReason.MoveNext()
                Loop

            End If

            ' The recordset is closed only inside this branch, because no query runs for a blank
            ' status.
            objStatusReason.Close()
            bizObject = Nothing

        End If

        'Set focus
        SetFocus(StatusReason)

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* AssetClass_SelectedIndexChanged(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub AssetClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetClass.SelectedIndexChanged

        Dim objAssetType As ADODB.Recordset

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '
        '' PopulateAssetType Sub
        '
        ' This sub pop up the Asset Type
        '
        Dim strAssetClass As String
        Dim intItems As Object
        Dim bizObject As Object

        objAssetType = New ADODB.Recordset

        intItems = 0

        'Set AssetClass string to value from dropdown
        strAssetClass = AssetClass.SelectedItem.Text

        'Clear dropdown
        AssetType.Items.Clear()

        'Add blank line to first item in AssetType dropdown
        AssetType.Items.Add(" ")
        ' As with StatusReason, index 0 is a blank entry, so types start at index 1.
        AssetType.Items(0).Text = " "

        If Not IsNothing(AssetClass.SelectedItem) And Trim(strAssetClass) <> "" Then

            ' Retrieve and populate AssetType here
            intItems = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Types are limited to the selected class within the Asset module and sorted by type
            ' name.
            objAssetType = bizObject.EAGet("Type", "Type", "Class = '" & Replace(strAssetClass, "'", "''") & "' AND EAModule = 'Asset'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objAssetType.EOF Then

                objAssetType.MoveFirst()
                Do While Not objAssetType.EOF
                    If Not IsDBNull(objAssetType.Fields("Type").Value) Then
                        intItems = intItems + 1
                        AssetType.Items.Add(objAssetType.Fields("Type").Value)
                        ' intItems tracks the index of the newly added type, offset by one for the
                        ' leading blank.
                        AssetType.Items(intItems).Text = objAssetType.Fields("Type").Value

                    End If
                    objAssetType.MoveNext()
                Loop

            End If

            objAssetType.Close()
            bizObject = Nothing

        End If

        ' Unlike the Status and Department handlers, this one does not move focus after refilling
        ' the list.
        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub

    '****************************************************************************************************
    '*
    '* CreateNewAsset_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' ClearDirtyData is called here, not SaveDirtyData, before the form is reset for a new
        ' asset.
        ClearDirtyData()

        Session.Remove("CreateNewAsset")
        ' Remove followed by Add leaves a single fresh "True" flag that other code can check after
        ' the redirect.
        Session.Add("CreateNewAsset", "True")

        ' Clear out current Info fields
        Clear_Info()

        ' Buttons for components, attributes, financing, schedule, associations, audit and
        ' licenses are turned off while a new asset is being created.
        Components.Enabled = False
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Audit.Enabled = False
        Licenses.Enabled = False
        ' Both record-lock keys are removed, so no lock state from the previous asset carries over
        ' to the new one.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")

        ' The caption is looked up in Application by joining the session language and " Save". For
        ' example, language "EN" reads the key "EN Save".
        SaveAsset.Text = Application.Item(Session("Language") & " Save")

        ' The page is reloaded so it starts fresh with the CreateNewAsset flag set.
        Response.Redirect("Asset.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* Attributes_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click

        '
        ' Attributes_Click Sub
        '
        ' This sub is used to go to Attributes Program
        '
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' Edits are saved through SaveDirtyData before leaving, just as in the other navigation
        ' handlers.
        SaveDirtyData()

        Response.Redirect("AssetAttributes.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* Schedule_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click

        '
        ' Schedule_Click
        '
        ' This sub is used to go to Schedule Program
        '
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' SaveDirtyData runs first so the schedule page is reached only after pending edits are
        ' handled.
        SaveDirtyData()

        Response.Redirect("AssetSchedule.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* AssetAttachments_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub AssetAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetAttachments.Click

        '
        ' AssetAttachments_Click
        '
        ' This sub is used to go to Attachments Program
        '
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' SaveDirtyData runs first, then the attachments page opens.
        SaveDirtyData()

        Response.Redirect("AssetAttachments.aspx")

        Exit Sub

ErrorTrap:

        Exit Sub

    End Sub
    '****************************************************************************************************
    '*
    '* AssetConsole_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click

        '
        ' Console_Click
        '
        ' This sub is used to go to Console Program
        '
        Response.Redirect("AssetConsole.aspx")

    End Sub

    '****************************************************************************************************
    '*
    '* SetFocus(Control)
    '*
    '****************************************************************************************************
    Private Sub SetFocus(ByVal ctrl As Control)

        ' The script finds the control by its rendered ClientID, which may differ from its server
        ' ID inside naming containers.
        Dim sb As String = "<script language='javascript'>" & _
            "document.getElementById('" & ctrl.ClientID & "').focus();" & "</script>"

        ' The key is always "FocusScript", so only the first SetFocus registered in a request
        ' takes effect.
        MyBase.Page.RegisterStartupScript("FocusScript", sb)

    End Sub
    '****************************************************************************************************
    '*
    '* SelectPreDefinedAsset_Click(Object, EventArgs)
    '*
    '****************************************************************************************************
    Private Sub SelectPreDefinedAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectPreDefinedAsset.Click

        ' This redirect runs without SaveDirtyData or an error trap, so unsaved edits on the form
        ' are not kept.
        Response.Redirect("PreDefinedAsset.aspx")

    End Sub

End Class
