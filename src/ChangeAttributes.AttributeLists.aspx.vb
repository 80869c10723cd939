' Handles the attribute-list side of a change-record attributes page: it translates captions,
' fills a value list from the attribute chosen in a predefined list, tracks grid paging and row
' selection, checks permissions and navigates away. Paging, highlight and record-lock choices are
' kept in session keys, which this code sets or removes before redirecting back to
' ChangeAttributes.aspx. Most handlers set On Error GoTo only when the session Tracing value is
' "False", so errors are swallowed silently in that mode and raised otherwise.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class ChangeAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is looked up in Application state under a key made of the session Language, a
    ''' space and an English phrase; for example, language "French" with " Save" gives the key
    ''' "French Save".
    ''' </summary>
    Private Sub Translate()
        AssetAttributeLabel.Text = Application.Item(Session("Language") & " Change Attributes")
        SelectPreDefinedAttributeLabel.Text = Application.Item(Session("Language") & " Select PreDefined Attribute")
        Label5.Text = Application.Item(Session("Language") & " Attribute")
        Label3.Text = Application.Item(Session("Language") & " Attribute Value")
        Label4.Text = Application.Item(Session("Language") & " Create New Attribute")
        Label6.Text = Application.Item(Session("Language") & " Attribute")
        ClearAttributes.Text = Application.Item(Session("Language") & " Clear")
        Label2.Text = Application.Item(Session("Language") & " Attribute Value")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        No.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Incident.Text = Application.Item(Session("Language") & " Change")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")
        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Audit.Text = Application.Item(Session("Language") & " Audit")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The ErrorHandler label is empty, so when tracing is off any error simply ends the
        ' handler with no message.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' SaveDirtyData is called before Response.Redirect because the redirect ends the request,
        ' and nothing placed after it would run.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The new page index is kept in session so it outlives this request, and the highlighted row
    ''' is dropped because it is a row index on the previous page. BindData then refills the grid
    ''' for the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        Dim NextPage As Integer

        NextPage = e.NewPageIndex
        DataGrid1.CurrentPageIndex = NextPage
        Session.Remove("ChangeAttributesPageIndex")
        Session.Add("ChangeAttributesPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedChangeAttributeID")

        BindData()
    End Sub

    ''' <summary>
    ''' Only the "AttributeID_Click" command acts; any other command name falls through and does
    ''' nothing. ItemIndex is relative to the current page, so the third row on any page is 2; that
    ''' index is stored as the highlight, and the record key read from DataKeys at that index is
    ''' stored as the record to lock.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim IDKey As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If e.CommandName = "AttributeID_Click" Then
            IDKey = DataGrid1.DataKeys(CInt(e.Item.ItemIndex))
            Session.Remove("HighlightedChangeAttributeID")
            Session.Add("HighlightedChangeAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockChangeAttributeID")
            Session.Add("RecordLockChangeAttributeID", IDKey)
            Response.Redirect("ChangeAttributes.aspx")
            Exit Sub
        End If
        Exit Sub
ErrorHandler:
    End Sub


    ''' <summary>
    ''' For LDAP logins the agent ID is replaced by the login type string before the check is passed
    ''' to the late-bound BizClass.NET object. If an error is trapped, the function returns its
    ''' default value, False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim Ocheck As Object
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Ocheck = CreateObject("BizClass.NET")
        CheckPermissions = Ocheck.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Ocheck = Nothing
        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' The page sends anyone whose LoggedIn session value is gone to the login page. With a
    ''' non-blank choice, the item's text fills the Attribute label and its value is used as the
    ''' AttributeName filter. A blank choice clears the edit fields and sets the save button to the
    ''' " Modify" caption.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        Dim Ds As DataSet
        Dim dr As DataRow
        Dim FieldObject As Object
        Dim FieldValue As Object
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            FieldValue = AttributesList.SelectedItem.Value
            FieldObject = AttributesList.SelectedItem.Text
            Attribute.Text = Trim(FieldObject)
            ValuesList.Items.Clear()
            ' A blank first entry is added so index 0 is always a no-choice item; Clear_Info later
            ' edits Items(0) directly.
            ValuesList.Items.Add(" ")
            Dim ODataAccess As Object
            ODataAccess = CreateObject("BizClass.NET")
            With ODataAccess
                ' Rows are limited to the Change module and to the chosen attribute name, with
                ' single quotes doubled, so O'Brien becomes O''Brien inside the filter string.
                Ds = .EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Change' AND AttributeName = '" & Replace(Trim(FieldValue), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            For Each dr In Ds.Tables(0).Rows
                ' Each entry shows the AttributeValue and carries the PreDefinedAttributeID as its
                ' value, so a non-blank value marks a real predefined entry.
                ValuesList.Items.Add(New ListItem(CStr(dr.Item("AttributeValue").ToString), CStr(dr.Item("PreDefinedAttributeID").ToString)))
            Next
            Ds.Dispose()
            AttributeValueTextBox.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            DBID.Text = ""
            AttributeValueTextBox.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Picking a value copies its text into the value box. The blank entry has an empty value, so
    ''' picking it clears DBID and the box. Both branches reset the button to the " Save" caption.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim FieldObject As String = ""
        If Not IsNothing(ValuesList.SelectedItem.Text) And Not Trim(ValuesList.SelectedItem.Value).Length = 0 Then
            FieldObject = ValuesList.SelectedItem.Text
            AttributeValueTextBox.Text = FieldObject
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            DBID.Text = ""
            AttributeValueTextBox.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' ClearDirtyData runs before Clear_Info so pending edits are dropped first. The grid is then
    ''' unbound, set back to page 0 and hidden together with its paging label and count.
    ''' </summary>
    Private Sub ClearAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ClearDirtyData()
        Clear_Info()
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Exit Sub

ErrorHandler:
    End Sub

    'This sub clears all of the matches criteria information out of the form.
    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        DBID.Text = ""
        AttributesList.Items(0).Text = ""
        AttributesList.Items(0).Value = ""
        AttributesList.SelectedIndex = 0
        ValuesList.Items(0).Text = ""
        ValuesList.Items(0).Value = ""
        ValuesList.SelectedIndex = 0
        Attribute.Text = ""
        AttributeValueTextBox.Text = ""
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        DeleteAttribute.Enabled = False
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        No.Enabled = False
        Yes.Enabled = False
        Session.Remove("HighlightedChangeAttributeID")
        Session.Remove("ChangeAttributesPageIndex")
        ' The page index is stored as 0 rather than only removed, so a later read finds the first
        ' page instead of no value.
        Session.Add("ChangeAttributesPageIndex", 0)
        Session.Remove("RecordLockChangeAttributeID")
        Session.Remove("RecordLockChangeAttributeIDTryAndGetLock")
        SaveAttribute.Enabled = True

        Response.Redirect("ChangeAttributes.aspx")
        Exit Sub
ErrorHandler:
    End Sub

End Class
