' Asset schedule page code that wipes the schedule form's values from session state and checks the
' logged-in user's rights through a late-bound permissions component. ClearDirtyData removes the
' session keys holding in-progress schedule fields and the record lock id, so the next visit
' starts blank. CheckPermissions asks the component about one permission, and SetLoginView runs it
' for Read, Create and Delete on the Asset module.
Imports System.Data.SqlClient
Imports System.Web.UI

Imports System.Web.UI.WebControls


Imports System.Net.Mail

Partial Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session.Remove ignores absent keys, so this can run whether or not the form was ever filled.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("AssetSchedule_ScheduleType_Text")
        Session.Remove("AssetSchedule_ScheduleType_Value")
        Session.Remove("AssetSchedule_Name")
        Session.Remove("AssetSchedule_Description")
        Session.Remove("AssetSchedule_ScheduleClass_Value")
        Session.Remove("AssetSchedule_ScheduleClass_Text")
        Session.Remove("AssetSchedule_ScheduleType_Value")
        Session.Remove("AssetSchedule_ScheduleType_Text")
        Session.Remove("AssetSchedule_ScheduleFrequency_Value")
        Session.Remove("AssetSchedule_ScheduleFrequency_Text")
        Session.Remove("AssetSchedule_Period")
        Session.Remove("AssetSchedule_ScheduleTier1_Value")
        Session.Remove("AssetSchedule_ScheduleTier1_Text")
        Session.Remove("AssetSchedule_ScheduleTier2_Value")
        Session.Remove("AssetSchedule_ScheduleTier2_Text")
        Session.Remove("AssetSchedule_ScheduleTier3_Value")
        Session.Remove("AssetSchedule_ScheduleTier3_Text")
        Session.Remove("AssetSchedule_ScheduleTier4_Value")
        Session.Remove("AssetSchedule_ScheduleTier4_Text")
        Session.Remove("AssetScheduleCompany")
        Session.Remove("AssetScheduleBusinessUnit")
        Session.Remove("AssetScheduleSite")
        Session.Remove("AssetScheduleOrganization")
        Session.Remove("AssetScheduleDepartment")
        Session.Remove("AssetScheduleAssignedTo")
        Session.Remove("AssetSchedule_ScheduleStatus_Value")
        Session.Remove("AssetSchedule_ScheduleStatus_Text")
        Session.Remove("AssetSchedule_ScheduleStartDate")
        Session.Remove("AssetSchedule_ScheduleEndDate")
        Session.Remove("AssetSchedule_ScheduledDuration")
        Session.Remove("AssetSchedule_ActualStartDate")
        Session.Remove("AssetSchedule_ActualEndDate")
        Session.Remove("AssetSchedule_ActualDuration")
        Session.Remove("AssetSchedule_DBID")
        Session.Remove("AssetSchedule_Submitter")
        Session.Remove("AssetSchedule_SubmitDate")
        Session.Remove("AssetSchedule_LastModifiedBy")
        Session.Remove("AssetSchedule_LastModifiedDate")
        ' Removing the stored lock id means this session no longer points at the schedule record
        ' it held.
        Session.Remove("RecordLockAssetScheduleID")

    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With tracing off, any runtime error jumps to PROC_EXIT and the function returns its
        ' default False; with tracing on, errors reach the caller.
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT
        ' LDAP logins are checked under the login type name instead of the passed id, so an
        ' LDAP-Contact login is checked as "LDAP-Contact".
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        ' The component is created through late binding on each call.
        Dim objAccessCheck = CreateObject("EasyAccess.biz") 'make the check permissions object
        CheckPermissions = CBool(objAccessCheck.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID))
        objAccessCheck = Nothing

PROC_EXIT:
    End Function

    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT
        ' Single quotes are doubled for use inside a SQL string literal, so ab'c becomes ab''c.
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")

PROC_EXIT:
    End Function

End Class
