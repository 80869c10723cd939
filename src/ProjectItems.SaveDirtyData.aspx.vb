' Copies this page's form values into session state and asks a late-bound business object whether
' an agent holds a permission. CheckPermissions rewrites the agent ID for LDAP logins and then
' passes it with the session's login type, login ID and session ID to the business object,
' returning its answer. SaveDirtyData writes each field's current text under a
' "ProjectItems"-prefixed session key, so the values persist across requests in the same session.
Imports System.Reflection
Imports System.Web.UI.WebControls

Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

#Region " Form Constants "

    ''' <summary>
    ''' Returns the business object's verdict for the agent, permission type and module; when errors
    ''' are being suppressed, any failure makes it return False, the Boolean default, because the
    ''' result was never assigned.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, _
        ByVal PermissionType As String, _
        ByVal EAModule As String) As Boolean

        'Check for Tracing
        If Session("Tracing") = "False" Then
            ' Error suppression is on only when the session's Tracing value is exactly "False";
            ' otherwise a failure in object creation or the call propagates to the caller.
            On Error GoTo SkipErrorHandling
        End If
        'set 'LDAP-Agent' as AgentID when LoginType=LDAP-Agent
        If Session("LoginType") = "LDAP-Agent" Then
            ' For an LDAP agent login, the AgentID argument is replaced, so every LDAP agent is
            ' checked under the single ID "LDAP-Agent".
            AgentID = "LDAP-Agent"
        End If

        'set 'LDAP-Contact' as AgentID when LoginType=LDAP-Contact
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim result As Boolean
        Dim obj As Object

        'Added Module Name to CheckPermissions
        obj = CreateObject("EasyAccess.biz")
        ' The object is late-bound, so the method name and argument list are resolved only at run
        ' time; the last three arguments come from the session rather than from the caller.
        result = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = result
        obj = Nothing

' Execution also reaches this label on the normal path, so both success and a suppressed error
' leave the function here.
SkipErrorHandling:
        Exit Function
    End Function
    ''' <summary>
    ''' Writes each control's displayed value, not its underlying value, into session state; a list
    ''' with nothing selected is skipped and keeps whatever session value it already had.
    ''' </summary>
    Public Sub SaveDirtyData()

        ' SelectedItem is Nothing when the list has no selection, which also keeps the .Text
        ' access below from failing.
        If IsNothing(Phase.SelectedItem) = False Then
            ' Removing before adding leaves exactly one entry per key, holding the latest value.
            Session.Remove("ProjectItemsPhase")
            Session.Add("ProjectItemsPhase", Phase.SelectedItem.Text)
        End If

        ' Text boxes are copied whenever their Text is not Nothing, so a blank box writes an empty
        ' string over any earlier value.
        If IsNothing(Name.Text) = False Then
            Session.Remove("ProjectItemsName")
            Session.Add("ProjectItemsName", Name.Text)
        End If

        If IsNothing(Sequence.Text) = False Then
            Session.Remove("ProjectItemsSequence")
            Session.Add("ProjectItemsSequence", Sequence.Text)
        End If

        If IsNothing(Description.Text) = False Then
            Session.Remove("ProjectItemsDescription")
            Session.Add("ProjectItemsDescription", Description.Text)
        End If

        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("ProjectItemsStatus")
            Session.Add("ProjectItemsStatus", Status.SelectedItem.Text)
        End If

        If IsNothing(ItemType.SelectedItem) = False Then
            ' The session key is "ProjectItemsType", not "ProjectItemsItemType", so code that
            ' reads this value back must use this key.
            Session.Remove("ProjectItemsType")
            Session.Add("ProjectItemsType", ItemType.SelectedItem.Text)
        End If

        If IsNothing(Priority.SelectedItem) = False Then
            Session.Remove("ProjectItemsPriority")
            Session.Add("ProjectItemsPriority", Priority.SelectedItem.Text)
        End If

        If IsNothing(ProjectedCost.Text) = False Then
            Session.Remove("ProjectItemsProjectedCost")
            Session.Add("ProjectItemsProjectedCost", ProjectedCost.Text)
        End If

        If IsNothing(CurrentCost.Text) = False Then
            Session.Remove("ProjectItemsCurrentCost")
            Session.Add("ProjectItemsCurrentCost", CurrentCost.Text)
        End If

        If IsNothing(ActualCost.Text) = False Then
            Session.Remove("ProjectItemsActualCost")
            Session.Add("ProjectItemsActualCost", ActualCost.Text)
        End If

        If IsNothing(PercentageCompleted.Text) = False Then
            Session.Remove("ProjectItemsPercentageCompleted")
            Session.Add("ProjectItemsPercentageCompleted", PercentageCompleted.Text)
        End If

        If IsNothing(ProposedStart.Text) = False Then
            Session.Remove("ProjectItemsProposedStart")
            Session.Add("ProjectItemsProposedStart", ProposedStart.Text)
        End If

        If IsNothing(AuditDate.Text) = False Then
            Session.Remove("ProjectItemsAuditDate")
            Session.Add("ProjectItemsAuditDate", AuditDate.Text)
        End If

        If IsNothing(ActualStart.Text) = False Then
            Session.Remove("ProjectItemsActualStart")
            Session.Add("ProjectItemsActualStart", ActualStart.Text)
        End If

        If IsNothing(ProposedEnd.Text) = False Then
            Session.Remove("ProjectItemsProposedEnd")
            Session.Add("ProjectItemsProposedEnd", ProposedEnd.Text)
        End If

        If IsNothing(ActualEnd.Text) = False Then
            Session.Remove("ProjectItemsActualEnd")
            Session.Add("ProjectItemsActualEnd", ActualEnd.Text)
        End If

        If IsNothing(ProposedEnd.Text) = False Then
            Session.Remove("ProjectItemsProposedEnd")
            Session.Add("ProjectItemsProposedEnd", ProposedEnd.Text)
        End If

        If IsNothing(Deadline.Text) = False Then
            Session.Remove("ProjectItemsDeadline")
            Session.Add("ProjectItemsDeadline", Deadline.Text)
        End If

        If IsNothing(Company.SelectedItem) = False Then
            Session.Remove("ProjectItemsCompany")
            Session.Add("ProjectItemsCompany", Company.SelectedItem.Text)
        End If

        If IsNothing(BusinessUnit.SelectedItem) = False Then
            Session.Remove("ProjectItemsBusinessUnit")
            Session.Add("ProjectItemsBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        If IsNothing(SiteDropDown.SelectedItem) = False Then
            ' The SiteDropDown control is stored under the key "ProjectItemsSite".
            Session.Remove("ProjectItemsSite")
            Session.Add("ProjectItemsSite", SiteDropDown.SelectedItem.Text)
        End If

        If IsNothing(Organization.SelectedItem) = False Then
            Session.Remove("ProjectItemsOrganization")
            Session.Add("ProjectItemsOrganization", Organization.SelectedItem.Text)
        End If

        If IsNothing(Department.SelectedItem) = False Then
            Session.Remove("ProjectItemsDepartment")
            Session.Add("ProjectItemsDepartment", Department.SelectedItem.Text)
        End If

        If IsNothing(AssignedTo.SelectedItem) = False Then
            Session.Remove("ProjectItemsAssignedTo")
            Session.Add("ProjectItemsAssignedTo", AssignedTo.SelectedItem.Text)
        End If

        ' The four Tier boxes are stored under keys numbered the same as the controls, Tier1
        ' through Tier4.
        If IsNothing(Tier1.Text) = False Then
            Session.Remove("ProjectItemsTier1")
            Session.Add("ProjectItemsTier1", Tier1.Text)

        End If

        If IsNothing(Tier2.Text) = False Then
            Session.Remove("ProjectItemsTier2")
            Session.Add("ProjectItemsTier2", Tier2.Text)
        End If

        If IsNothing(Tier3.Text) = False Then
            Session.Remove("ProjectItemsTier3")
            Session.Add("ProjectItemsTier3", Tier3.Text)
        End If

        If IsNothing(Tier4.Text) = False Then
            Session.Remove("ProjectItemsTier4")
            Session.Add("ProjectItemsTier4", Tier4.Text)
        End If

        ' The resource list's displayed text is stored under "ProjectItemsSelectResource",
        ' matching the control name.
        If IsNothing(SelectResource.SelectedItem) = False Then
            Session.Remove("ProjectItemsSelectResource")
            Session.Add("ProjectItemsSelectResource", SelectResource.SelectedItem.Text)
        End If

    End Sub


#End Region

End Class
