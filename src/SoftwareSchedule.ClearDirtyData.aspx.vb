' Clears the software schedule page's cached form values from session state, asks a late-bound
' business object whether a user holds a permission, and provides a login-view setup routine. The
' members share only the ASP.NET Session. CheckPermissions and SetLoginView both read
' Session("Tracing") to decide whether runtime errors are swallowed or allowed to propagate.
#Region "Imports statements"
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Web.Mail
Imports System.DateTime
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports Microsoft.ReportingServices.RdlExpressions
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Reflection
Imports System.Web.UI.Page
#End Region

#Region "Class definition"
Partial Class SoftwareSchedule : Inherits System.Web.UI.Page

    'Clears the dirty row fields from the session variable
    Private Sub ClearDirtyData()
        ' Session.Remove has no effect on a key that is absent, so this sub can run whether or not
        ' any form values were cached.
        Session.Remove("SoftwareSchedule_ScheduleType_Text")
        Session.Remove("SoftwareSchedule_ScheduleType_Value")
        Session.Remove("SoftwareSchedule_Name")
        Session.Remove("SoftwareSchedule_Description")
        Session.Remove("SoftwareSchedule_ScheduleClass_Value")
        Session.Remove("SoftwareSchedule_ScheduleClass_Text")
        Session.Remove("SoftwareSchedule_ScheduleType_Value")
        Session.Remove("SoftwareSchedule_ScheduleType_Text")
        Session.Remove("SoftwareSchedule_ScheduleFrequency_Value")
        Session.Remove("SoftwareSchedule_ScheduleFrequency_Text")
        Session.Remove("SoftwareSchedule_Period")
        Session.Remove("SoftwareSchedule_ScheduleTier1_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier1_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier2_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier2_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier3_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier3_Text")
        Session.Remove("SoftwareSchedule_ScheduleTier4_Value")
        Session.Remove("SoftwareSchedule_ScheduleTier4_Text")
        Session.Remove("SoftwareScheduleCompany")
        Session.Remove("SoftwareScheduleBusinessUnit")
        Session.Remove("SoftwareScheduleSite")
        Session.Remove("SoftwareScheduleOrganization")
        Session.Remove("SoftwareScheduleDepartment")
        Session.Remove("SoftwareScheduleAssignedTo")
        Session.Remove("SoftwareSchedule_ScheduleAssignedTo_Text")
        Session.Remove("SoftwareSchedule_ScheduleStatus_Value")
        Session.Remove("SoftwareSchedule_ScheduleStatus_Text")
        Session.Remove("SoftwareSchedule_ScheduleStartDate")
        Session.Remove("SoftwareSchedule_ScheduleEndDate")
        Session.Remove("SoftwareSchedule_Duration")
        Session.Remove("SoftwareSchedule_ActualStartDate")
        Session.Remove("SoftwareSchedule_ActualEndDate")
        Session.Remove("SoftwareSchedule_Duration")
        Session.Remove("SoftwareSchedule_DBID")
        Session.Remove("SoftwareSchedule_Submitter")
        Session.Remove("SoftwareSchedule_SubmitDate")
        Session.Remove("SoftwareSchedule_LastModifiedBy")
        Session.Remove("SoftwareSchedule_LastModifiedDate")
        ' Dropping this key along with the form fields means a later record edit does not see the
        ' schedule id stored here.
        Session.Remove("RecordLockScheduleID")
    End Sub

#Region "Access control"

    '***********************************************************************
    ' ControlName	        :	CheckPermissions
    ' Description		    :	Calls out to the Biz dll to check permission for module
    '                           and activity level access
    ' Parameters		    :	AgentID, PermissionType, EAModule
    ' Return			    :	True or False
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42107 ' Function doesn't return a value on all code paths
        ' Only the exact text "False" installs the handler; with any other Tracing value, errors
        ' propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        ' For both LDAP login types, the login type replaces the caller's AgentID, so every LDAP
        ' user of that kind is checked under one shared identity.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim EASupportBiz As Object = CreateObject("EasyAccess.biz")
        ' The late-bound call passes the session's login type, login id and session id along with
        ' the three arguments, so the result can depend on the current session as well as on the
        ' agent.
        CheckPermissions = EASupportBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Releasing the reference after the call keeps the object from living beyond this check.
        EASupportBiz = Nothing
        ' Normal completion also ends here, returning whatever value the business object gave.
        PROC_EXIT:
        Exit Function
        ' Any error jumps here and exits without assigning the result, so the function returns
        ' False, the Boolean default.
        PROC_ERR:
        GoTo PROC_EXIT
#Enable Warning BC42107 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    End Function

#End Region

    'Page Setup
    Public Function SetLoginView()
        ' Declared with no return type, the function returns Object. No value is assigned, so
        ' callers always receive Nothing.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        PROC_EXIT:
        Exit Function
        PROC_ERR:
        GoTo PROC_EXIT
    End Function

End Class
#End Region
