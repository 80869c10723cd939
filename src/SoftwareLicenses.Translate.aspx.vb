' Code-behind for the software license page: it fills captions and tooltips for the session's
' language, saves or discards pending edits before leaving or clearing, and checks the user's
' rights through a late-bound permission component. The methods share state through Session keys
' such as Language, Tracing, LoginType, LoginID, CurrentSoftware and
' ShowInSoftwareLicenseDatagrid. Most methods use the same error pattern. When Session("Tracing")
' is "False", a runtime error jumps to the Err_Handler label at the end and is silently dropped.
' With any other value, errors rise to the caller.
#Region "Imports statements"
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationSettings
Imports System.DBNull
Imports System.Web.Mail
#End Region

Partial Public Class SoftwareLicense
    Inherits System.Web.UI.Page

#Region "Translate"
    ' Set the text values on the ASPX page to the selected language
    Private Sub Translate()
        ' Each caption is looked up in Application state under the key "<language> <phrase>". For
        ' example, Language "English" reads the item "English Search". There is no On Error line
        ' here, so a failing lookup raises to the caller whatever Tracing holds.
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Software.Text = Application.Item(Session("Language") & " Software")
        Licenses.Text = Application.Item(Session("Language") & " Licenses")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        LicenseLabel.Text = Application.Item(Session("Language") & " License")
        Label8.Text = Application.Item(Session("Language") & " License Details")
        Label9.Text = Application.Item(Session("Language") & " Asset Information")
        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Purchase Date")
        DeployedDateLabel.Text = Application.Item(Session("Language") & " Install Date")
        DateInformationLabel.Text = Application.Item(Session("Language") & " Date Information")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        Label1.Text = Application.Item(Session("Language") & " License Type")
        Label4.Text = Application.Item(Session("Language") & " License Key")
        Label11.Text = Application.Item(Session("Language") & " Name")
        Label5.Text = Application.Item(Session("Language") & " Quantity")
        Label12.Text = Application.Item(Session("Language") & " Download URL")
        Label6.Text = Application.Item(Session("Language") & " Description")
        Label7.Text = Application.Item(Session("Language") & " Cost")
        Label10.Text = Application.Item(Session("Language") & " Asset")
        Label12.Text = Application.Item(Session("Language") & " Component")
        AvailabilityDateLabel.Text = Application.Item(Session("Language") & " Received Date")
        ReturnDateLabel.Text = Application.Item(Session("Language") & " Expiry Date")
        DisposalDateLabel.Text = Application.Item(Session("Language") & " Upgrade Date")
        AuditDateLabel.Text = Application.Item(Session("Language") & " Audit Date")
        SaveLicense.Text = Application.Item(Session("Language") & " Save")
        RemoveComponent.Text = Application.Item(Session("Language") & " Delete")
        YesClick.Text = Application.Item(Session("Language") & " Yes")
        NoClick.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SoftwareConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewSoftware.Text = Application.Item(Session("Language") & " Create New Software")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub
#End Region

#Region "LockSoftware"
    Public Sub LockSoftware()
        ' Only the exact string "False" turns on error suppression.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' The flag is kept as the string "True", not a Boolean, so code reading it must compare
        ' strings.
        Session.Remove("SoftwareLocked")
        Session.Add("SoftwareLocked", "True")
' Normal execution also falls through to this label, and nothing follows it, so the error path and
' the success path both simply return.
Err_Handler:
    End Sub
#End Region

#Region "LoadToolTips"
    ' ***********************************************************************
    ' Set the control tooltips to the selected language
    ' ***********************************************************************
    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Tooltips are assigned only for English. Other languages keep whatever tooltips the page
        ' markup defines.
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to search for Software"
            Software.ToolTip = "Click here to create and update Software"
            Licenses.ToolTip = "Click here to view LicenseInformation"
            Attributes.ToolTip = "Click here to create and update Attributes for the Software"
            Finances.ToolTip = "Click here to create and update Finances for the Software"
            Schedule.ToolTip = "Click here to create and update Schedule for the Software"
            Associations.ToolTip = "Click here to create and update Associations for the Software"
            Attachments.ToolTip = "Click here to view and update Attachment information for this Software"
            Audit.ToolTip = "Click here to view Audit History for the Software"
            ClearButton.ToolTip = "Click here to clear the License information"
            RemoveComponent.ToolTip = "Click here to remove this License from this Software"
            SaveLicense.ToolTip = "Click here to add this License to this Software"
        End If
Err_Handler:
    End Sub
#End Region

#Region "SearchButton_Click"
    ' **********************************************************************
    '  Go to the Software search page
    ' **********************************************************************
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Pending edits are saved before the redirect because Response.Redirect ends processing of
        ' this page, and no later step would run.
        SaveDirtyData()
        Response.Redirect("SoftwareSearch.aspx")
Err_Handler:
    End Sub
#End Region

#Region "Software_Click"
    ' **********************************************************************
    '  Go to the Software page
    ' **********************************************************************
    Private Sub Software_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Software.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Same order as the search button: save pending edits first, then leave for the Software
        ' page.
        SaveDirtyData()
        Response.Redirect("Software.aspx")
Err_Handler:
    End Sub
#End Region

#Region "CheckUserPermissions"
    ''' <summary>
    ''' The Boolean result comes from the external component. If an error is suppressed, the
    ''' function exits without assigning a value and returns the default False, so a failed check
    ''' denies the permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' For LDAP logins, the individual agent ID is replaced by the login type string, so the
        ' check runs against that shared identity instead of the user.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim MyEA As Object
        ' The component is created by ProgID and called late-bound, which Option Strict Off
        ' allows. A method name or argument mismatch shows only at run time.
        MyEA = CreateObject("EasyAccess.biz")
        ' The login type, login ID and session ID are passed along with the requested permission
        ' and module, so the component can judge the request in context.
        CheckPermissions = MyEA.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyEA = Nothing
Err_Handler:
    End Function
#End Region

#Region "ClearButton_Click"
    '**********************************************************************
    ' Purpose:  Clears the data associated with the License
    '           from the labels and 
    '           textboxes on the form.
    '**********************************************************************
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Pending changes are discarded first, so the later rebind does not carry unsaved license
        ' edits forward.
        ClearDirtyData()
        Clear_info()
        ' Detaching the data source and resetting to page 0 before DataBind empties the grid. This
        ' means a later bind starts on the first page instead of a page index that may no longer
        ' exist.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        ' The grid mode in Session is reset to "Softwares Licenses". Removing before adding leaves
        ' one entry holding the new value.
        Session.Remove("ShowInSoftwareLicenseDatagrid")
        Session.Add("ShowInSoftwareLicenseDatagrid", "Softwares Licenses")
        SaveLicense.Enabled = True
        ' 6/20/06
        If Not IsNothing(Session("CurrentSoftware")) Then LicenseLabel.Text = Application.Item(Session("Language") & " Licenses for Software") & " " & Session("CurrentSoftware")
        ' BindData runs last, after the session mode and the label have been reset.
        BindData()
Err_Handler:
    End Sub
#End Region

#Region "DeleteComponent_Click"
    Private Sub DeleteComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Single quotes in the login ID are doubled, as in a SQL string literal, before the ID is
        ' passed to the permission check.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
            ' The denial is shown by writing a client-side VBScript MsgBox into the ErrorMessage
            ' label, so it appears as a browser dialog when the page renders. Its text and title
            ' come from Application and Session values.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to delete a Software License.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
Err_Handler:
    End Sub
#End Region

End Class
