' Part of the asset attributes web page: captions, navigation, grid paging and row selection, plus
' helpers for server time, permissions and login status. Translate fills control captions from
' application-level strings keyed by the session language. The navigation handlers call
' SaveDirtyData before each redirect. Paging and row clicks store the page index, highlighted row
' and locked attribute ID in session keys that persist across requests. The helpers call a
' late-bound "EasyAccess.biz" object, and when session "Tracing" is "False" any error jumps to an
' empty handler, so the function returns its type's default value.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.OleDb
Imports System.Web.UI.WebControls


Partial Public Class AssetAttributes
    Inherits System.Web.UI.Page


    Private Sub Translate()
        ' Each key is the session language, a space and an English phrase; with language "French"
        ' this looks up Application("French Search").
        SearchButton.Text = Application(Session("Language") & " Search")

        Asset.Text = Application(Session("Language") & " Asset")
        Components.Text = Application(Session("Language") & " Components")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Finances.Text = Application(Session("Language") & " Finances")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Schedule.Text = Application(Session("Language") & " Schedule")

        AssetAttributeLabel.Text = Application(Session("Language") & " Asset Attributes")
        SelectPreDefinedAttributeLabel.Text = Application(Session("Language") & " Select PreDefined Attribute")
        ' Label5 and Label6 share the " Attribute" key, and Label3 and Label2 share " Attribute
        ' Value".
        Label5.Text = Application(Session("Language") & " Attribute")
        Label3.Text = Application(Session("Language") & " Attribute Value")
        Label4.Text = Application(Session("Language") & " Create New Attribute")
        Label6.Text = Application(Session("Language") & " Attribute")
        ClearAttributes.Text = Application(Session("Language") & " Clear")
        Label2.Text = Application(Session("Language") & " Attribute Value")
        DeleteAttribute.Text = Application(Session("Language") & " Delete Attribute")
        Yes.Text = Application(Session("Language") & " Yes")
        SaveAttribute.Text = Application(Session("Language") & " Save")
        No.Text = Application(Session("Language") & " No")
        CreateNewComponent.Text = Application(Session("Language") & " Create New Component")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        AssetConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")

        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application(Session("Language") & " Create New Asset")
        Logout.Text = Application(Session("Language") & " Logout")
        Licenses.Text = Application(Session("Language") & " Licenses")
    End Sub


    Public Function GetServerTime() As Date
        ' The handler is installed only when Tracing is "False"; otherwise errors propagate, and
        ' on a handled error the function returns the default Date, 1/1/0001 00:00.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim ObjectBiz As Object
        ' CreateObject gives a late-bound object, so the member calls below compile only because
        ' Option Strict is Off.
        ObjectBiz = CreateObject("EasyAccess.biz")
        GetServerTime = ObjectBiz.GetServerTime
        ObjectBiz = Nothing

' The normal path also reaches this label, but nothing follows it, so both paths simply exit.
ErrorHandler:
    End Function


    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Saving comes first because Response.Redirect ends the response, so code placed after it
        ' would not run.
        SaveDirtyData()
        ' If RecordLockIncidentID is unset, the URL ends with "IncidentID=" and no value.
        Response.Redirect("Incident.aspx?IncidentID=" & Session("RecordLockIncidentID"))

ErrorHandler:
    End Sub


    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
    End Sub


    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")

ErrorHandler:
    End Sub


    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

ErrorHandler:
    End Sub


    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new index is set before BindData so the rebind shows the requested page, and it is
        ' kept in session so later requests can reuse it.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AssetAttributesPageIndex")
        Session.Add("AssetAttributesPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight holds a row position within a page, so it is cleared because it would
        ' point at the wrong row on the new page.
        Session.Remove("HighlightedAssetAttributeID")
        BindData()
    End Sub


    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If e.CommandName = "AttributeID_Click" Then
            ' Despite the variable name, this is the DataKeys entry of the clicked row, which
            ' becomes the locked attribute ID.
            Dim IncidentID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAssetAttributeID")
            ' ItemIndex is the row's position on the current page, e.g. 2 for the third visible
            ' row.
            Session.Add("HighlightedAssetAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockAssetAttributeID")
            Session.Add("RecordLockAssetAttributeID", IncidentID)
            Response.Redirect("AssetAttributes.aspx")
        End If

ErrorHandler:
    End Sub


    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' LDAP logins substitute their login type for AgentID, so permissions are checked for that
        ' shared identity, not the individual login.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim ObjectBiz As Object, Result As Boolean
        ObjectBiz = CreateObject("EasyAccess.biz")
        Result = ObjectBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = Result
        ObjectBiz = Nothing

ErrorHandler:
    End Function


    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Doubling apostrophes keeps the ID inside the quoted filter literal, turning a'b into
        ' a''b.
        Dim LoginID As String = Replace(Session("LoginID"), "'", "''")
        Dim ObjectBiz As Object, RS As Recordset
        ObjectBiz = CreateObject("EasyAccess.biz")
        RS = ObjectBiz.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No matching agent row, so the same ID is looked up in the LDAPLogin table instead.
        If RS.EOF = True Then
            StillLoggedIn = False
            RS.Close()
            ObjectBiz = Nothing
            ObjectBiz = CreateObject("EasyAccess.biz")
            RS = ObjectBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = True Then
                StillLoggedIn = False
            ElseIf IsDBNull(RS.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf RS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            RS.MoveFirst()
            ' The same status rules apply to an agent row as to an LDAP row.
            If IsDBNull(RS.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf RS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        ' This closes whichever recordset is current, the agent one or the LDAP one.
        RS.Close()
        ObjectBiz = Nothing

ErrorHandler:
    End Function


End Class
