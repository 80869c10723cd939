' Keeps a service request form's entered values in session state across trips to other pages and
' sends the user to knowledge-base and problem searches built from the form. RestoreDirtyData
' copies saved session values back into the form and locks the request type. ClearDirtyData
' discards them through bizClass and removes the session keys. The search and grid handlers call
' SaveDirtyData before redirecting. Knowledge-base searches receive product, version, platform and
' database as KBSearchTier1 to KBSearchTier4, and problem searches receive one criteria string.
' Most handlers trap errors only when Session("Tracing") is "False", jumping to an empty label
' just before End Sub.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web

Imports Microsoft.VisualBasic
Imports System.Web.Mail

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each field is restored only when its session key exists, so a missing key leaves the control
    ''' as it is. For lists, the saved value is not looked up among the items: item 0 is selected
    ''' and its text is overwritten with the saved string.
    ''' </summary>
    Public Sub RestoreDirtyData()

        ' With tracing anything other than "False", errors propagate to the caller. Otherwise a
        ' failure on any field jumps to the end, so the remaining fields and the request-type lock
        ' are skipped.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(Session("IncidentContactID")) Then
            ' These lists get no empty-item guard, so an empty list leaves SelectedItem as Nothing
            ' and the next line fails.
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("IncidentContactID")
        End If

        If Not IsNothing(Session("IncidentFirstName")) Then
            FirstName.Text = Session("IncidentFirstName")
        End If

        If Not IsNothing(Session("IncidentLastName")) Then
            LastName.Text = Session("IncidentLastName")
        End If

        If Not IsNothing(Session("IncidentPhone")) Then
            Phone.Text = Session("IncidentPhone")
        End If

        If Not IsNothing(Session("IncidentEMail")) Then
            EMail.Text = Session("IncidentEMail")
        End If

        If Not IsNothing(Session("IncidentCompany")) Then
            CompanyDropDownList.SelectedIndex = 0
            CompanyDropDownList.SelectedItem.Text = Session("IncidentCompany")
        End If

        If Not IsNothing(Session("IncidentAddress")) Then
            Address.Text = Session("IncidentAddress")
        End If

        If Not IsNothing(Session("IncidentCity")) Then
            City.Text = Session("IncidentCity")
        End If

        If Not IsNothing(Session("IncidentState")) Then
            ' State does not set SelectedIndex, so the text of whichever item is currently
            ' selected is replaced.
            State.SelectedItem.Text = Session("IncidentState")
        End If

        If Not IsNothing(Session("IncidentZip")) Then
            Zip.Text = Session("IncidentZip")
        End If

        If Not IsNothing(Session("IncidentSummary")) Then
            Summary.Text = Session("IncidentSummary")
        End If

        If Not IsNothing(Session("IncidentPriority")) Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("IncidentPriority")
        End If

        If Not IsNothing(Session("IncidentStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("IncidentStatus")
        End If

        If Not IsNothing(Session("IncidentStartdate")) Then
            StartDate.Text = Session("IncidentStartdate")
        End If

        If Not IsNothing(Session("IncidentSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("IncidentSLA")
        End If

        If Not IsNothing(Session("IncidentProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("IncidentProduct")
        End If

        If Not IsNothing(Session("IncidentVersion")) Then
            ' An empty placeholder item is added so that index 0 exists and SelectedItem is not
            ' Nothing when its text is set.
            If Version.Items.Count < 1 Then
                Version.Items.Add("")
            End If
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("IncidentVersion")
        End If

        If Not IsNothing(Session("IncidentPlatform")) Then
            If Platform.Items.Count < 1 Then
                Platform.Items.Add("")
            End If
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("IncidentPlatform")
        End If

        If Not IsNothing(Session("IncidentDatabase")) Then
            If Database.Items.Count < 1 Then
                Database.Items.Add("")
            End If
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("IncidentDatabase")
        End If

        If Not IsNothing(Session("IncidentAssignedToGroup")) Then
            If AssignedToGroup.Items.Count < 1 Then
                AssignedToGroup.Items.Add("")
            End If
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("IncidentAssignedToGroup")
        End If

        If Not IsNothing(Session("IncidentAssignedTo")) Then
            If AssignedTo.Items.Count < 1 Then
                AssignedTo.Items.Add("")
            End If
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("IncidentAssignedTo")
        End If

        If Not IsNothing(Session("IncidentResolutionDate")) Then
            ResolutionDate.Text = Session("IncidentResolutionDate")
        End If

        If Not IsNothing(Session("IncidentCauseType")) Then
            CauseType.SelectedIndex = 0
            CauseType.SelectedItem.Text = Session("IncidentCauseType")
        End If

        If Not IsNothing(Session("IncidentResolution")) Then
            Resolution.Text = Session("IncidentResolution")
        End If

        ' The request type maps to a fixed item position: "Incident Request" is 0, "Change
        ' Request" is 1 and "Requisition Request" is 2. Any other value leaves the selection
        ' unchanged.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            RequestType.SelectedIndex = 0
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            RequestType.SelectedIndex = 1
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
            RequestType.SelectedIndex = 2
        End If

        ' The type list is disabled even when no type matched, so the user cannot switch the
        ' request's type on the restored form.
        RequestType.Enabled = False

ErrorHandler:

    End Sub

    ''' <summary>
    ''' The bizClass call runs first. Because error trapping here is unconditional, a failure there
    ''' skips every Session.Remove below and leaves the saved values in place.
    ''' </summary>
    Public Sub ClearDirtyData()

        On Error GoTo ErrorHandler

        ' At most one clear method runs, chosen by the request type. For any other type no
        ' bizClass call is made, but the session keys are still removed.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            Dim myBizObject As New bizClass
            myBizObject.ClearIncidentDirtyData()
            myBizObject = Nothing
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            Dim myBizObject As New bizClass
            myBizObject.ClearChangeDirtyData()
            myBizObject = Nothing
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
            Dim myBizObject As New bizClass
            myBizObject.ClearRequisitionDirtyData()
            myBizObject = Nothing
        End If

        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")

        ' Work-log values and the request-field pair are dropped together with the form fields, so
        ' a later RestoreDirtyData finds none of them.
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")

        Session.Remove("ServiceRequestRequestField")
        Session.Remove("ServiceRequestRequestFieldValue")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Sets focus in the browser by emitting a startup script that looks the control up by its
    ''' rendered ClientID.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)

        Dim focusScript As String = "<script language='javascript'>" & "document.getElementById('" + ctrl.ClientID + "').focus();" & "</script>"

        ' The fixed key "FocusScript" means only one focus script is registered per page. A later
        ' call in the same request is ignored, so the first call wins.
        Page.RegisterStartupScript("FocusScript", focusScript)

    End Sub

    ''' <summary>
    ''' Saves the form, publishes the trimmed product, version, platform and database selections as
    ''' search tiers, flags an incident-driven search and moves to the knowledge-base page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Saving comes first so the form's current values are in session before the redirect ends
        ' this request.
        SaveDirtyData()

        ' Each tier key is removed before being conditionally re-added, so a blank or missing
        ' selection clears any value left from an earlier search instead of leaving it stale.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Product.SelectedItem) Then
            If Not Trim(Product.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier1", Trim(Product.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier2")
        If Not IsNothing(Version.SelectedItem) Then
            If Not Trim(Version.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier2", Trim(Version.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) Then
            If Not Trim(Platform.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier3", Trim(Platform.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) Then
            If Not Trim(Database.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier4", Trim(Database.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBIncidentSearch")
        ' The flag is always set to "True" here, marking the search as started from this form.
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Behaves the same as Button1_Click, with AndAlso short-circuiting so SelectedItem.Text is
    ''' read only when an item is selected.
    ''' </summary>
    Private Sub KnowledgeImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles KnowledgeImage.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Session.Remove("KBSearchTier1")
        If Not IsNothing(Product.SelectedItem) AndAlso Not Trim(Product.SelectedItem.Text) = "" Then
            Session.Add("KBSearchTier1", Trim(Product.SelectedItem.Text))
        End If

        Session.Remove("KBSearchTier2")
        If Not IsNothing(Version.SelectedItem) AndAlso Not Trim(Version.SelectedItem.Text) = "" Then
            Session.Add("KBSearchTier2", Trim(Version.SelectedItem.Text))
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) AndAlso Not Trim(Platform.SelectedItem.Text) = "" Then
            Session.Add("KBSearchTier3", Trim(Platform.SelectedItem.Text))
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) AndAlso Not Trim(Database.SelectedItem.Text) = "" Then
            Session.Add("KBSearchTier4", Trim(Database.SelectedItem.Text))
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Each non-blank selection becomes an equality test with single quotes doubled. The tests are
    ''' joined with " And " in the order product, version, platform, database. For example, product
    ''' "Tom's" and database "X" give "Tier1 = 'Tom''s' And Tier4 = 'X'".
    ''' </summary>
    Private Sub SearchSimilarProblems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchSimilarProblems.Click

        ' Tracing governs error trapping the same way as in the other handlers. When trapping is
        ' off, an exception from SaveDirtyData or the redirect reaches the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        ' The string starts as Nothing, and Len(Nothing) is 0, so the first non-blank selection
        ' becomes the start of the string without a leading " And ".
        Dim problemSearchCriteriaString As String

        Session.Remove("KBSearchTier1")
        ' Blankness is judged on the trimmed text, but the untrimmed text goes into the criterion.
        ' A version of " 5.0 " therefore yields "Tier2 = ' 5.0 '".
        If Not IsNothing(Product.SelectedItem) AndAlso Not Trim(Product.SelectedItem.Text) = "" Then
            problemSearchCriteriaString = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
        End If

        If Not IsNothing(Version.SelectedItem) AndAlso Not Trim(Version.SelectedItem.Text) = "" Then
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) AndAlso Not Trim(Platform.SelectedItem.Text) = "" Then
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) AndAlso Not Trim(Database.SelectedItem.Text) = "" Then
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        Session.Remove("gbl_ProblemSearchCriteriaString")
        ' With no non-blank selections the criteria become "1=1", a condition true for every row,
        ' so the problem search is unfiltered.
        Session.Add("gbl_ProblemSearchCriteriaString", IIf(Len(problemSearchCriteriaString) = 0, "1=1", problemSearchCriteriaString))

        Response.Redirect("ProblemSearch.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Builds the same problem-search criteria as SearchSimilarProblems_Click. For example, only
    ''' platform "Win" and database "SQL" selected give "Tier3 = 'Win' And Tier4 = 'SQL'", and no
    ''' selections give "1=1".
    ''' </summary>
    Private Sub SearchSimilarImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SearchSimilarImageButton1.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        Dim problemSearchCriteriaString As String

        Session.Remove("KBSearchTier1")
        If Not IsNothing(Product.SelectedItem) AndAlso Not Trim(Product.SelectedItem.Text) = "" Then
            ' A quote inside a value is doubled so it stays inside the quoted literal. Product
            ' "O'Neil" becomes "Tier1 = 'O''Neil'".
            problemSearchCriteriaString = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
        End If

        If Not IsNothing(Version.SelectedItem) AndAlso Not Trim(Version.SelectedItem.Text) = "" Then
            ' The first clause present has no " And " before it. Every later clause is appended
            ' with one, in the fixed order Tier1 to Tier4.
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) AndAlso Not Trim(Platform.SelectedItem.Text) = "" Then
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) AndAlso Not Trim(Database.SelectedItem.Text) = "" Then
            If Len(problemSearchCriteriaString) < 1 Then
                problemSearchCriteriaString = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                problemSearchCriteriaString = problemSearchCriteriaString & " And Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        Session.Remove("gbl_ProblemSearchCriteriaString")
        ' Removing the key before adding it guarantees a single current value for the
        ' problem-search page to read.
        Session.Add("gbl_ProblemSearchCriteriaString", IIf(Len(problemSearchCriteriaString) = 0, "1=1", problemSearchCriteriaString))

        Response.Redirect("ProblemSearch.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' This handler has no error trap, so failures in BindData propagate.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' The new page index is kept in session so the grid can reopen on the same page after a
        ' round trip.
        Session.Remove("ServiceRequestAttributesPageIndex")
        Session.Add("ServiceRequestAttributesPageIndex", DataGrid1.CurrentPageIndex)

        ' The highlighted row is stored as a row position within the page (see DataGrid1_Click).
        ' It no longer points at the same row once the page changes, so it is dropped.
        Session.Remove("HighlightedServiceRequestAttributeID")

        ' Rebinding is needed because changing CurrentPageIndex alone does not refresh the rows
        ' shown.
        BindData()

    End Sub

    ''' <summary>
    ''' Only the "Attribute_Click" command acts. Any other command still runs SaveDirtyData but then
    ''' does nothing more.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        If e.CommandName = "Attribute_Click" Then

            ' DataKeys is indexed by the row's position on the current page, which matches
            ' e.Item.ItemIndex and gives that row's attribute key.
            Dim incidentAttributeID As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            Session.Remove("HighlightedServiceRequestAttributeID")
            ' Two values are stored: the page-relative row position for highlighting, and the
            ' attribute ID under the record-lock key.
            Session.Add("HighlightedServiceRequestAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentAttributeID")
            Session.Add("RecordLockIncidentAttributeID", incidentAttributeID)

            ' Redirecting to this same page starts a fresh request, which picks up the newly
            ' stored highlight and record-lock values.
            Response.Redirect("ServiceRequest.aspx")

        End If

ErrorHandler:

    End Sub

End Class
