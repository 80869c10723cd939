' This page class drives an incident-attribute screen. Translate fills control captions from
' Application entries whose keys join the session language and a phrase. The navigation handlers
' call SaveDirtyData before redirecting away. Grid paging and row selection are kept in session
' keys that later requests read back. The two drop-downs pull predefined values through a
' late-bound BizClass.NET object. Every handler checks Session("Tracing"): when it is "False", On
' Error sends any runtime error to the label at the end, so the handler quietly stops partway.
Imports System
Imports System.web
Imports System.Web.UI.WebControls

Partial Public Class IncidentAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption comes from Application(language &amp; " phrase"). For example, with
    ''' Session("Language") set to "English", Label5 reads the entry "English Attribute". A missing
    ''' entry leaves the caption empty.
    ''' </summary>
    Private Sub Translate()
        AssetAttributeLabel.Text = Application(Session("Language") & " Incident Attributes")
        SelectPreDefinedAttributeLabel.Text = Application(Session("Language") & " Select PreDefined Attribute")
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

        MainConsole.Text = Application(Session("Language") & " Main Console")
        AssetConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
        SearchButton.Text = Application(Session("Language") & " Search")
        Incident.Text = Application(Session("Language") & " Incident")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Resolution.Text = Application(Session("Language") & " Resolution")
        Attributes.Text = Application(Session("Language") & " Request Fields")
        Approvals.Text = Application(Session("Language") & " Approvals")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
        Associations.Text = Application(Session("Language") & " Associations")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Audit.Text = Application(Session("Language") & " Audit")
        Approvals.Text = Application(Session("Language") & " Approvals")
        Attributes.Text = Application(Session("Language") & " Request Fields")

    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' Errors are trapped only when Tracing is exactly "False". Any other value lets exceptions
        ' propagate, which shows the full error while tracing.
        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        ' SaveDirtyData runs before Response.Redirect because the redirect ends the response by
        ' default, so later statements would not execute.
        SaveDirtyData()
        ' The incident page to return to is chosen by the incident ID held in
        ' Session("RecordLockIncidentID").
        Response.Redirect("Incident.aspx?IncidentID=" & Session("RecordLockIncidentID"))
UrlError1:
    End Sub

    Private Sub MainConsole_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        SaveDirtyData()

        ' The console target is not fixed here; it is whatever page path the session stored under
        ' ConsolePage.
        Response.Redirect(Session("ConsolePage"))
UrlError1:
    End Sub
    Private Sub SearchButton_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        SaveDirtyData()

        Response.Redirect("Search.aspx")
UrlError1:
    End Sub
    Private Sub ChangeSettings_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
UrlError1:
    End Sub
    ''' <summary>
    ''' The new page index goes into session so that BindData and later requests can restore the
    ''' same page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("IncidentAttributesPageIndex")
        Session.Add("IncidentAttributesPageIndex", DataGrid1.CurrentPageIndex)

        ' The highlight is cleared because it holds a page-relative item index. Keeping it would
        ' mark the same row position on the new page.
        Session.Remove("HighlightedIncidentAttributeID")

        BindData()

    End Sub

    ''' <summary>
    ''' Only the "AttributeID_Click" command acts. The row's data key becomes the record-lock
    ''' attribute ID, and its item index on the current page becomes the highlight. Redirecting to
    ''' the same page then reloads it with that selection. For example, the third row on any page
    ''' stores index 2.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        Dim RecordLockIncidentAttributeID As String

        If e.CommandName = "AttributeID_Click" Then
            RecordLockIncidentAttributeID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedIncidentAttributeID")
            Session.Add("HighlightedIncidentAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentAttributeID")
            Session.Add("RecordLockIncidentAttributeID", RecordLockIncidentAttributeID)
            Response.Redirect("IncidentAttributes.aspx")
        End If

UrlError1:
    End Sub


    ''' <summary>
    ''' For LDAP logins the agent ID is replaced by the login type string, so the check runs for the
    ''' LDAP role rather than the individual. If an error is trapped before the assignment, the
    ''' function returns False, the Boolean default.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim Biz As Object = CreateObject("BizClass.NET")
        CheckPermissions = Biz.CheckPermissions(AgentID, _
                                    PermissionType, _
                                    EAModule, _
                                    Session("LoginType"), _
                                    Session("LoginID"), _
                                    Session.SessionID)
        Biz = Nothing
UrlError1:
    End Function

    ''' <summary>
    ''' A selection with a non-blank value loads that attribute's predefined values. Otherwise the
    ''' editor fields are reset and the save button is relabelled Modify.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim AttributeName As Object
        Dim PreDefinedAttributeID As Object
        Dim DS As DataSet
        Dim DR As DataRow

        ' Both conditions are evaluated because And does not short-circuit. An item whose value is
        ' only spaces counts as the empty choice.
        If (Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0) Then
            PreDefinedAttributeID = AttributesList.SelectedItem.Value
            AttributeName = AttributesList.SelectedItem.Text
            Attribute.Text = Trim(AttributeName)

            ValuesList.Items.Clear()
            ' The leading blank entry lets the value list start with nothing chosen. Picking it
            ' later takes the else branch in ValuesList_SelectedIndexChanged.
            ValuesList.Items.Add(" ")
            Dim Biz As Object = CreateObject("BizClass.NET")
            ' The filter matches AttributeName against the selected item's Value, not its Text.
            ' Single quotes are doubled for the SQL literal, so "O'Neil" becomes "O''Neil". Rows
            ' are sorted by AttributeValue and capped at 99999.
            DS = Biz.EAget("PreDefinedAttribute", _
                           "PreDefinedAttributeID, AttributeValue", _
                           "EAModule = 'Incident' AND AttributeName = '" & Replace(Trim(PreDefinedAttributeID), "'", "''") & "'", _
                           99999, _
                           "AttributeValue", _
                           Session("LoginType"), _
                           Session("LoginID"), _
                           Session.SessionID)

            For Each DR In DS.Tables(0).Rows
                ' Each list item shows the value text and carries the PreDefinedAttributeID as its
                ' value. That makes every loaded entry non-blank for the value-list handler.
                ValuesList.Items.Add(New ListItem(DR.Item("AttributeValue").ToString(), DR.Item("PreDefinedAttributeID").ToString()))
            Next

            DS.Dispose()
            AttributeValueTextBox.Text = ""
            SaveAttribute.Text = Application(Session("Language") & " Save")

        Else
            DBID.Text = ""
            AttributeValueTextBox.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application(Session("Language") & " Modify")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Choosing a real value copies its text into the editable box. Choosing the blank entry clears
    ''' DBID and the box. Both branches label the button Save.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If (Not IsNothing(ValuesList.SelectedItem.Text) And Not Trim(ValuesList.SelectedItem.Value).Length = 0) Then
            AttributeValueTextBox.Text = ValuesList.SelectedItem.Text
            SaveAttribute.Text = Application(Session("Language") & " Save")
        Else
            DBID.Text = ""
            AttributeValueTextBox.Text = ""
            SaveAttribute.Text = Application(Session("Language") & " Save")
        End If

ErrorHandler:
    End Sub
    ''' <summary>
    ''' ClearDirtyData and Clear_Info run first. The grid is then unbound, returned to page 0 and
    ''' hidden together with the paging and count labels, so nothing from the previous listing
    ''' remains visible.
    ''' </summary>
    Private Sub ClearAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttributes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo UrlError1
        End If


        ClearDirtyData()

        Clear_Info()

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

UrlError1:
    End Sub


End Class
