' Handles navigation away from the known-error form and carries its unsaved field values across
' those trips through Session. Each navigation handler calls SaveDirtyData before it redirects,
' and the reset link is the one exception. SaveDirtyData copies each control's text, or its
' selected item's text, into a Session key prefixed with KnownError. RestoreDirtyData reads the
' same keys back into the controls, so the two key lists must stay paired. The reset link instead
' calls ClearDirtyData and ClearKnownError, then reloads the form. Every method except
' Button1_Click installs its error handler only when Session("Tracing") is "False", so with
' tracing on, errors surface instead of silently ending the method.
Partial Class KnownError
    Inherits System.Web.UI.Page

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' The handler is installed only when Tracing holds exactly "False". Any other value,
        ' including a missing key, leaves errors unhandled so they propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        ' This handler discards the form's data instead of saving it. Both clear calls run before
        ' the redirect because the redirect ends processing of this request, so any step placed
        ' after it would not run.
        ClearDirtyData()
        ClearKnownError()
        Response.Redirect("KnownError.aspx")

' This label is reached both after an error and by normal fall-through once the steps above
' finish. Either way the sub just exits, so a failure before the redirect leaves the user on the
' current page with no message.
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ShowAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Saving first lets the form's entries be put back on return. Every navigation handler in
        ' this class except the reset link follows the same save-then-redirect order.
        SaveDirtyData()
        Response.Redirect("Audit.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("Company.aspx")

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        ' Only the exact text "Enabled" selects the LDAP contact page. Any other value, or no
        ' value, goes to Contact.aspx.
        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        ' The destination comes from Session("ConsolePage"), so that key must hold a page address
        ' before this runs.
        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("KnownErrorWorklog.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("KnownErrorAttachments.aspx")

ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' This differs from ShowAudit_Click only in its target page, KnownErrorAudit.aspx rather than
    ''' Audit.aspx.
    ''' </summary>
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("KnownErrorAudit.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("KnownErrorAssociations.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns whatever the late-bound EasyAccess.biz object's CheckPermissions decides, passing it
    ''' the login type, login ID and session ID along with the requested permission and module. The
    ''' function value starts as False, so any error while the handler is active returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' For LDAP logins the agent ID is replaced by the login type text. As a result, all LDAP
        ' agents share one identity in the check, as do all LDAP contacts, rather than being
        ' checked by individual ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim biz = CreateObject("EasyAccess.biz")
        CheckPermissions = biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
ErrorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' No error handler is installed here, so any failure propagates whatever Tracing holds. Apart
    ''' from that, this behaves the same as FrequentlyAsked_Click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SaveDirtyData()
        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
    End Sub

    Private Sub CompanyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click
        Dim CompanyID As Long
        Dim CompanyName As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim biz
        Dim rsbiz As New ADODB.Recordset

        ' The form is saved before the lookup, so it is saved even if the lookup then fails.
        SaveDirtyData()

        ' A single space marks the blank entry, and in that case the lookup is skipped but the
        ' redirect still happens. If nothing is selected, reading SelectedItem.Text fails, and
        ' with the handler active the sub exits without redirecting.
        If CompanyDropDownList.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            ' Doubling quotes keeps the name inside the SQL literal. For example, "O'Neil" becomes
            ' CompanyName Like '%O''Neil%', a partial match stored for Company.aspx, while the
            ' query below uses an exact match.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")
            CompanyName = CompanyDropDownList.SelectedItem.Text
            biz = CreateObject("EasyAccess.biz")
            ' Only the CompanyID column is requested, for rows whose name equals the selected text
            ' exactly, ordered by name.
            rsbiz = biz.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When no company matches, RecordLockCompanyID and CompanyRedirect keep whatever
            ' values they already had.
            If rsbiz.EOF = False Then
                ' If several companies share the name, the first row in name order supplies the
                ' ID.
                rsbiz.MoveFirst()
                CompanyID = rsbiz.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If

            rsbiz.Close()
            biz = Nothing
        End If
        ' This is set on every path that reaches here, blank selection included.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Drop-downs are saved by the selected item's display text, not its value. Each Remove before
    ''' Add replaces any earlier entry. A control whose checked property is Nothing is skipped,
    ''' which leaves the value saved by an earlier call in place rather than clearing it.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("KnownErrorCompanyDropDownList")
            Session.Add("KnownErrorCompanyDropDownList", CompanyDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(VendorContact.Text) Then
            Session.Remove("KnownErrorVendorContact")
            Session.Add("KnownErrorVendorContact", VendorContact.Text)
        End If
        If Not IsNothing(Ticket.Text) Then
            Session.Remove("KnownErrorTicket")
            Session.Add("KnownErrorTicket", Ticket.Text)
        End If
        If Not IsNothing(VendorSLA.SelectedItem) Then
            Session.Remove("KnownErrorVendorSLA")
            Session.Add("KnownErrorVendorSLA", VendorSLA.SelectedItem.Text)
        End If
        If Not IsNothing(VendorPhone.Text) Then
            Session.Remove("KnownErrorVendorPhone")
            Session.Add("KnownErrorVendorPhone", VendorPhone.Text)
        End If
        If Not IsNothing(VendorEmail.Text) Then
            ' RestoreDirtyData reads this exact key, spelled with a capital M, so both places must
            ' change together.
            Session.Remove("KnownErrorVendorEMail")
            Session.Add("KnownErrorVendorEMail", VendorEmail.Text)
        End If
        If Not IsNothing(ViewAccess.SelectedItem) Then
            Session.Remove("KnownErrorViewAccess")
            Session.Add("KnownErrorViewAccess", ViewAccess.SelectedItem.Text)
        End If
        If Not IsNothing(Manager.SelectedItem) Then
            Session.Remove("KnownErrorManager")
            Session.Add("KnownErrorManager", Manager.SelectedItem.Text)
        End If
        If Not IsNothing(VendorName.Text) Then
            Session.Remove("KnownErrorVendorName")
            Session.Add("KnownErrorVendorName", VendorName.Text)
        End If
        If Not IsNothing(AssignedDate.Text) Then
            Session.Remove("KnownErrorAssignedDate")
            Session.Add("KnownErrorAssignedDate", AssignedDate.Text)
        End If
        If Not IsNothing(StatusReason.SelectedItem) Then
            Session.Remove("KnownErrorStatusReason")
            Session.Add("KnownErrorStatusReason", StatusReason.SelectedItem.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("KnownErrorLastModifiedBy")
            Session.Add("KnownErrorLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(Summary.Text) Then
            Session.Remove("KnownErrorSummary")
            Session.Add("KnownErrorSummary", Summary.Text)
        End If
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("KnownErrorPriority")
            Session.Add("KnownErrorPriority", Priority.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("KnownErrorStatus")
            Session.Add("KnownErrorStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(StartDate.Text) Then
            ' This key is spelled "Startdate" here and in RestoreDirtyData, and the two must stay
            ' identical.
            Session.Remove("KnownErrorStartdate")
            Session.Add("KnownErrorStartdate", StartDate.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("KnownErrorSLA")
            Session.Add("KnownErrorSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("KnownErrorProduct")
            Session.Add("KnownErrorProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("KnownErrorVersion")
            Session.Add("KnownErrorVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("KnownErrorPlatform")
            Session.Add("KnownErrorPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("KnownErrorDatabase")
            Session.Add("KnownErrorDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("KnownErrorAssignedToGroup")
            Session.Add("KnownErrorAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("KnownErrorAssignedTo")
            Session.Add("KnownErrorAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("KnownErrorLastModifiedDate")
            Session.Add("KnownErrorLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(Category.SelectedItem) Then
            Session.Remove("KnownErrorCategory")
            Session.Add("KnownErrorCategory", Category.SelectedItem.Text)
        End If
        If Not IsNothing(Urgency.SelectedItem) Then
            Session.Remove("KnownErrorUrgency")
            Session.Add("KnownErrorUrgency", Urgency.SelectedItem.Text)
        End If
        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("KnownErrorImpact")
            Session.Add("KnownErrorImpact", Impact.SelectedItem.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("KnownErrorSubmitter")
            Session.Add("KnownErrorSubmitter", Submitter.Text)
        End If
        If Not IsNothing(KnownErrorDBID.Text) Then
            Session.Remove("KnownErrorKnownErrorDBID")
            Session.Add("KnownErrorKnownErrorDBID", KnownErrorDBID.Text)
        End If
' If a control access fails midway, the keys written before it are already updated and the later
' ones keep their old values.
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Each saved key is applied only if it exists in Session, so a field never saved keeps the
    ''' value it was loaded with. Text boxes receive the saved text directly. Most drop-downs have
    ''' their first item selected and that item's display text overwritten with the saved text,
    ''' while the item's value stays unchanged.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(Session("KnownErrorKnownErrorDBID")) Then
            KnownErrorDBID.Text = Session("KnownErrorKnownErrorDBID")
        End If
        If Not IsNothing(Session("KnownErrorViewAccess")) Then
            ' For example, with items " ", "Public" and "Private" and a saved value of "Private",
            ' index 0 is selected and its text becomes "Private".
            ViewAccess.SelectedIndex() = 0
            ViewAccess.SelectedItem.Text = Session("KnownErrorViewAccess")
        End If
        If Not IsNothing(Session("KnownErrorManager")) Then
            Manager.SelectedIndex() = 0
            Manager.SelectedItem.Text = Session("KnownErrorManager")
        End If
        If Not IsNothing(Session("KnownErrorVendorName")) Then
            VendorName.Text = Session("KnownErrorVendorName")
        End If
        If Not IsNothing(Session("KnownErrorTicket")) Then
            Ticket.Text = Session("KnownErrorTicket")
        End If
        If Not IsNothing(Session("KnownErrorVendorPhone")) Then
            VendorPhone.Text = Session("KnownErrorVendorPhone")
        End If
        If Not IsNothing(Session("KnownErrorVendorEMail")) Then
            VendorEmail.Text = Session("KnownErrorVendorEMail")
        End If
        If Not IsNothing(Session("KnownErrorCompanyDropDownList")) Then
            CompanyDropDownList.SelectedIndex() = 0
            CompanyDropDownList.SelectedItem.Text = Session("KnownErrorCompanyDropDownList")
        End If
        If Not IsNothing(Session("KnownErrorVendorContact")) Then
            VendorContact.Text = Session("KnownErrorVendorContact")
        End If
        If Not IsNothing(Session("KnownErrorAssignedDate")) Then
            AssignedDate.Text = Session("KnownErrorAssignedDate")
        End If
        If Not IsNothing(Session("KnownErrorStatusReason")) Then
            ' StatusReason, Impact and Urgency skip the reset to index 0, so whichever item is
            ' currently selected receives the saved text.
            StatusReason.SelectedItem.Text = Session("KnownErrorStatusReason")
        End If
        If Not IsNothing(Session("KnownErrorSubmitter")) Then
            Submitter.Text = Session("KnownErrorSubmitter")
        End If
        If Not IsNothing(Session("KnownErrorSummary")) Then
            Summary.Text = Session("KnownErrorSummary")
        End If
        If Not IsNothing(Session("KnownErrorPriority")) Then
            Priority.SelectedIndex() = 0
            Priority.SelectedItem.Text = Session("KnownErrorPriority")
        End If
        If Not IsNothing(Session("KnownErrorStatus")) Then
            Status.SelectedIndex() = 0
            Status.SelectedItem.Text = Session("KnownErrorStatus")
        End If
        If Not IsNothing(Session("KnownErrorStartdate")) Then
            StartDate.Text = Session("KnownErrorStartdate")
        End If
        If Not IsNothing(Session("KnownErrorSLA")) Then
            SLA.SelectedIndex() = 0
            SLA.SelectedItem.Text = Session("KnownErrorSLA")
        End If
        If Not IsNothing(Session("KnownErrorVendorSLA")) Then
            VendorSLA.SelectedIndex() = 0
            VendorSLA.SelectedItem.Text = Session("KnownErrorVendorSLA")
        End If
        If Not IsNothing(Session("KnownErrorProduct")) Then
            Product.SelectedIndex() = 0
            Product.SelectedItem.Text = Session("KnownErrorProduct")
        End If
        If Not IsNothing(Session("KnownErrorVersion")) Then
            Version.SelectedIndex() = 0
            Version.SelectedItem.Text = Session("KnownErrorVersion")
        End If
        If Not IsNothing(Session("KnownErrorPlatform")) Then
            Platform.SelectedIndex() = 0
            Platform.SelectedItem.Text = Session("KnownErrorPlatform")
        End If
        If Not IsNothing(Session("KnownErrorDatabase")) Then
            Database.SelectedIndex() = 0
            Database.SelectedItem.Text = Session("KnownErrorDatabase")
        End If
        If Not IsNothing(Session("KnownErrorAssignedToGroup")) Then
            AssignedToGroup.SelectedIndex() = 0
            AssignedToGroup.SelectedItem.Text = Session("KnownErrorAssignedToGroup")
        End If
        If Not IsNothing(Session("KnownErrorAssignedTo")) Then
            AssignedTo.SelectedIndex() = 0
            AssignedTo.SelectedItem.Text = Session("KnownErrorAssignedTo")
        End If
        If Not IsNothing(Session("KnownErrorLastModifiedBy")) Then
            LastModifiedBy.Text = Session("KnownErrorLastModifiedBy")
        End If
        If Not IsNothing(Session("KnownErrorCategory")) Then
            Category.SelectedIndex() = 0
            Category.SelectedItem.Text = Session("KnownErrorCategory")
        End If
        If Not IsNothing(Session("KnownErrorLastModifiedDate")) Then
            LastModifiedDate.Text = Session("KnownErrorLastModifiedDate")
        End If
        If Not IsNothing(Session("KnownErrorImpact")) Then
            Impact.SelectedItem.Text = Session("KnownErrorImpact")
        End If
        If Not IsNothing(Session("KnownErrorUrgency")) Then
            Urgency.SelectedItem.Text = Session("KnownErrorUrgency")
        End If
' With the handler active, one failing field ends the restore, and every field after it in this
' order keeps its current value.
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' The clearing itself happens in bizClass.ClearKnownErrorDirtyData. This wrapper adds only the
    ''' Tracing-controlled error handling.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim biz As New bizClass
        biz.ClearKnownErrorDirtyData()
        biz = Nothing
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Saves the form, then passes the product, version, platform and database selections to the
    ''' knowledge-base search as four tier keys.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        ' Each tier key is removed before its conditional add, so a tier with no selection now
        ' does not keep a value from an earlier search.
        Session.Remove("KBSearchTier1")
        ' Tier 1 is left out both when nothing is selected and when the blank " " entry is
        ' selected. Tiers 2 to 4 check only for Nothing, so a blank selection is passed on as a
        ' single space.
        If IsNothing(Product.SelectedItem) OrElse Product.SelectedItem.Text = " " Then
        Else
            Session.Add("KBSearchTier1", Product.SelectedItem.Text)
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Version.SelectedItem) Then
            Session.Add("KBSearchTier2", Version.SelectedItem.Text)
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Add("KBSearchTier3", Platform.SelectedItem.Text)
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) Then
            Session.Add("KBSearchTier4", Database.SelectedItem.Text)
        End If
        ' This flag is reset and set to "True" on every call, so it is always present when
        ' KnowledgebaseSearch.aspx loads from here.
        Session.Remove("KBKnownErrorSearch")
        Session.Add("KBKnownErrorSearch", "True")
        Response.Redirect("KnowledgebaseSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub
End Class
