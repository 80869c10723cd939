Imports ADODB
Imports System.Timers
Imports System.Configuration
Imports System.Web.Mail
Imports System.IO
Imports System.IO.StringWriter
Imports System.Runtime
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Web

Partial Public Class Change
    Inherits System.Web.UI.Page

#Region " Change Specific "
    ''' <summary>
    ''' Sends the user to the contact list filtered by the last name typed on this form, either
    ''' through the directory (LDAP) search page or the database-backed contact page, depending on
    ''' the session's contact source.
    ''' </summary>
    Private Sub ViewLN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLN.Click
        ' Only when tracing is exactly "False" are runtime errors routed to ErrorHandlerForm;
        ' otherwise errors propagate and an entry marker is written into the response.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter ViewLN_Click")
        End If

        ' The login ID has single quotes doubled before being passed, the same quoting used for
        ' SQL literals elsewhere in this class.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ' The message text is looked up in application state under a key made of the session
            ' language followed by the English sentence, then shown through a client-side VBScript
            ' MsgBox titled with the session's MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Reader and Restricted_Reader logins fall through without any redirect, so for them the
        ' click does nothing beyond the permission check.
        If Session("LoginType") <> "Reader" And Session("LoginType") <> "Restricted_Reader" Then
            ' Pending edits on this form are saved before the session state for the contact page
            ' is reset and the user leaves the page.
            SaveDirtyData()
            Session.Remove("ContactSearchCriteria")
            Session.Remove("RecordLockContactID")
            Session.Remove("HighlightedContactDatagridID")
            ' Clearing the lock, highlight and page index makes the contact page start
            ' unpositioned on its first page rather than reusing a previous browse.
            Session.Remove("ContactPageIndex")
            Session.Remove("ContactDatagridType")
            Session.Add("ContactDatagridType", "Contact")
            Session.Remove("ContactRedirect")
            Session.Add("ContactRedirect", "True")
            Session.Remove("ContactInitialLoad")
            Session.Add("ContactInitialLoad", False)
            ' Any value other than "Enabled" selects the database path.
            If Session("ContactViaLDAP") = "Enabled" Then
                'Biz is setup to pull Contact data directly from Enterprise Directory
                Session.Remove("LDAPContactSearchCriteria")
                ' Builds a prefix match on surname, e.g. "Sm*th" becomes "(& (sn=Sm\2ath*) )", so
                ' a typed asterisk is matched literally and only the trailing one acts as a
                ' wildcard.
                Session.Add("LDAPContactSearchCriteria", "(& (sn=" & EscapeLdapFilterValue(LastName.Text) & "*) )")
                Response.Redirect("LDAPContact.aspx")
            Else
                'Biz is setup to pull Contact data from the Biz database
                Session.Add("ContactSearchCriteria", "LastName Like '%" & Replace(LastName.Text, "'", "''") & "%'")
                ' The database criteria are a substring match instead, e.g. "O'Brien" gives
                ' "LastName Like '%O''Brien%'", so matching is looser than on the LDAP path.
                Response.Redirect("Contact.aspx")
            End If
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub
    ''' <summary>
    ''' Same flow as ViewLN_Click, but filters contacts by phone number: telephoneNumber prefix
    ''' match for LDAP, Phone substring match for the database.
    ''' </summary>
    Private Sub ViewPhone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewPhone.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter ViewPhone_Click")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Session("LoginType") <> "Reader" And Session("LoginType") <> "Restricted_Reader" Then
            SaveDirtyData()
            Session.Remove("ContactSearchCriteria")
            Session.Remove("RecordLockContactID")
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Remove("ContactDatagridType")
            Session.Add("ContactDatagridType", "Contact")
            Session.Remove("ContactInitialLoad")
            Session.Add("ContactInitialLoad", False)
            Session.Remove("ContactRedirect")
            Session.Add("ContactRedirect", "True")

            If Session("ContactViaLDAP") = "Enabled" Then
                'Biz is setup to pull Contact data directly from Enterprise Directory
                Session.Remove("LDAPContactSearchCriteria")
                ' Phone text is escaped the same way, so parentheses in a number such as "(555)"
                ' become \28 and \29 rather than breaking the filter.
                Session.Add("LDAPContactSearchCriteria", "(& (telephoneNumber=" & EscapeLdapFilterValue(Phone.Text) & "*) )")
                Response.Redirect("LDAPContact.aspx")
            Else
                'Biz is setup to pull Contact data from the Biz database
                Session.Add("ContactSearchCriteria", "Phone Like '%" & Replace(Phone.Text, "'", "''") & "%'")
                Response.Redirect("Contact.aspx")
            End If
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub
    ''' <summary>
    ''' Same flow as ViewLN_Click, filtering contacts by e-mail address.
    ''' </summary>
    Private Sub ViewEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewEmail.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter ViewEmail_Click")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Session("LoginType") <> "Reader" And Session("LoginType") <> "Restricted_Reader" Then
            SaveDirtyData()
            Session.Remove("ContactSearchCriteria")
            ' Unlike the name and phone handlers, the database criteria are stored before the
            ' source is chosen, so they remain in the session even when the LDAP page is used.
            Session.Add("ContactSearchCriteria", "EMail Like '%" & Replace(EMail.Text, "'", "''") & "%'")
            Session.Remove("ContactInitialLoad")
            Session.Add("ContactInitialLoad", False)
            Session.Remove("RecordLockContactID")
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Remove("ContactDatagridType")
            Session.Add("ContactDatagridType", "Contact")
            Session.Remove("ContactRedirect")
            Session.Add("ContactRedirect", "True")

            If Session("ContactViaLDAP") = "Enabled" Then
                'Biz is setup to pull Contact data directly from Enterprise Directory
                Session.Remove("LDAPContactSearchCriteria")
                ' LDAP path matches addresses beginning with the typed text on the mail attribute.
                Session.Add("LDAPContactSearchCriteria", "(& (mail=" & EscapeLdapFilterValue(EMail.Text) & "*) )")
                Response.Redirect("LDAPContact.aspx")
            Else
                'Biz is setup to pull Contact data from the Biz database
                Response.Redirect("Contact.aspx")
            End If
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub
    ''' <summary>
    ''' Opens the asset page on the asset currently selected in the drop-down, looked up by its
    ''' displayed name, or on no asset when the selection is blank.
    ''' </summary>
    Private Sub ViewAssets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewAssets.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter ViewAssetID_Click")
        End If

        ' The permission checked here is Read on the Asset module, not Contact.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Session("LoginType") <> "Reader" And Session("LoginType") <> "Restricted_Reader" Then
            ' Defaults to 0, which is what gets stored as the lock ID when the name lookup returns
            ' no row or a null AssetID.
            Dim AssetID As Long
            SaveDirtyData()
            If Not Trim(AssetDropDownList.SelectedItem.Text) = "" Then
                If Not IsNothing(AssetDropDownList.SelectedItem) Then
                    Dim TheResultSet As Recordset = New Recordset
                    Dim MyReference
                    MyReference = CreateObject("EasyAccess.biz")
                    ' The name is matched exactly and results are ordered by AssetID descending;
                    ' with MoveFirst below, the highest AssetID wins when several assets share a
                    ' name.
                    TheResultSet = MyReference.EAGet("Asset", "AssetID", "Asset = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'", 1, "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If TheResultSet.EOF = False Then
                        TheResultSet.MoveFirst()
                        If Not IsDBNull(TheResultSet.Fields.Item("AssetID").Value) Then _
                           AssetID = TheResultSet.Fields.Item("AssetID").Value
                    End If
                    TheResultSet.Close()
                    MyReference = Nothing
                    Session.Remove("RecordLockAssetID")
                    ' Both keys receive the same ID; Asset.aspx reads them to choose the record to
                    ' show and to attempt a lock on it.
                    Session.Add("RecordLockAssetID", AssetID)
                    Session.Remove("RecordLockAssetIDTryAndGetLock")
                    Session.Add("RecordLockAssetIDTryAndGetLock", AssetID)
                    Response.Redirect("Asset.aspx")
                End If
            Else
                ' With a blank selection both keys are removed, so the asset page opens without a
                ' preselected record.
                Session.Remove("RecordLockAssetID")
                Session.Remove("RecordLockAssetIDTryAndGetLock")
                Response.Redirect("Asset.aspx")
            End If
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub

    ''' <summary>
    ''' Opens the contact page on the contact chosen in the ContactID list, also recording its
    ''' internal Contact_ID as the record to lock, or goes to the LDAP page searching by account
    ''' name.
    ''' </summary>
    Private Sub ViewContactid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewContactid.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter ViewContactID_Click")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Session("LoginType") <> "Reader" And Session("LoginType") <> "Restricted_Reader" Then
            SaveDirtyData()
            Dim TheResultSet As Recordset = New Recordset
            Dim MyReference
            ' The criteria and lock are only set when an item is selected and its value is
            ' non-blank; otherwise the redirect below still happens with whatever contact session
            ' state already exists.
            If Not IsNothing(ContactID.SelectedItem) Then
                If Not Trim(ContactID.SelectedItem.Value) = "" Then
                    Session.Remove("HighlightedContactDatagridID")
                    Session.Remove("ContactPageIndex")
                    Session.Remove("ContactDatagridType")
                    Session.Add("ContactDatagridType", "Contact")
                    Session.Remove("ContactSearchCriteria")
                    ' The list item's Value is used for the database lookup, while the LDAP branch
                    ' below uses the item's Text.
                    Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'")
                    Session.Remove("ContactRedirect")
                    Session.Add("ContactRedirect", "True")

                    TheResultSet = New Recordset
                    MyReference = CreateObject("EasyAccess.biz")
                    ' Ordered by Contact_ID ascending, so if several rows share this ContactID the
                    ' lowest Contact_ID becomes the locked record.
                    TheResultSet = MyReference.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If TheResultSet.EOF = False Then
                        TheResultSet.MoveFirst()
                        Session.Remove("RecordLockContactID")
                        ' When no row matches, RecordLockContactID is left untouched, keeping any
                        ' value from an earlier page.
                        Session.Add("RecordLockContactID", TheResultSet.Fields.Item("Contact_ID").Value)
                    End If
                    TheResultSet.Close()
                    MyReference = Nothing
                End If
            End If
            ' The database criteria above are stored whichever source is enabled.
            If Session("ContactViaLDAP") = "Enabled" Then
                'Biz is setup to pull Contact data directly from Enterprise Directory
                Session.Remove("LDAPContactSearchCriteria")
                ' This filter is a bare prefix match with no (& ...) wrapper; with no selection
                ' the key stays removed and the LDAP page gets no criteria.
                If Not IsNothing(ContactID.SelectedItem) Then _
                   Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & EscapeLdapFilterValue(ContactID.SelectedItem.Text) & "*) ")
                Response.Redirect("LDAPContact.aspx")
            Else
                'Biz is setup to pull Contact data from the Biz database
                Response.Redirect("Contact.aspx")
            End If
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub

    ''' <summary>
    ''' Starts a new task: there is no permission check or dirty-data save here, only a flag for
    ''' Task.aspx before redirecting.
    ''' </summary>
    Private Sub CreateTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateTask.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter CreateTask_Click")
        End If

        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub

    ''' <summary>
    ''' Escapes the characters that have special meaning in an LDAP search filter as a backslash
    ''' plus two hex digits, e.g. "a*(b)" becomes "a\2a\28b\29"; every other character is copied
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing yields an empty string, so the filters above degrade to a bare trailing wildcard
        ' that matches any value of the attribute.
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                ' The backslash must be escaped too, otherwise it would be read as the start of an
                ' escape sequence.
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                ' A NUL character is escaped as \00 so it cannot end the value early.
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Moves keyboard focus to the given control after the page loads by emitting a startup script
    ''' that looks the control up by its rendered ClientID.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim focusScript As String = "<script language='javascript'>document.getElementById('" + ctrl.ClientID + "').focus();</script>"
        ' The fixed key "FocusScript" means only one focus script is registered per request; a
        ' later call with the same key does not add a second one.
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    ''' <summary>
    ''' Navigates to the help console unconditionally, without saving or any permission check.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

        Exit Sub
    End Sub

#End Region

#Region " Time Calendar "
    ''' <summary>
    ''' TimeCalendar.aspx reads this session value to decide which set of entries to show.
    ''' </summary>
    Protected Sub ShowChangeSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowChangeSchedule.Click
        Session.Remove("TimeCalendarResults")
        Session.Add("TimeCalendarResults", "Planned Changes")
        Response.Redirect("TimeCalendar.aspx")
    End Sub
#End Region

#Region "Crystal Report Printing"
    ''' <summary>
    ''' Renders the Change.rpt Crystal report for the change ID on this form to a temporary PDF on
    ''' disk and streams that file back as the response.
    ''' </summary>
    Protected Sub PrintChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintChange.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter PrintChange_Click")
        End If

        Dim paramFields As New ParameterFields()
        Dim paramField As New ParameterField()
        Dim paramDV As New ParameterDiscreteValue()
        Dim myTableLogOnInfos As TableLogOnInfos = New TableLogOnInfos()
        Dim myTableLogOnInfo As TableLogOnInfo = New TableLogOnInfo()
        Dim myConnectionInfo As ConnectionInfo = New ConnectionInfo()
        Dim myReportDocument As ReportDocument = New ReportDocument()

        'Check Crystal Version and set appropriate location for report file, then check if the file exists in that location.
        Dim ReportLocation As String
        ' Ensures a trailing backslash, e.g. "C:\Reports" becomes "C:\Reports\" so the file name
        ' can be appended directly.
        If Not Right(Session.Item("ReportsURL"), 1) = "\" Then
            ReportLocation = Session.Item("ReportsURL") & "\"
        Else
            ReportLocation = Session.Item("ReportsURL")
        End If
        If Not System.IO.File.Exists(ReportLocation & "Change.rpt") Then
            ' Fallback location is a subfolder named by the session's Version value beneath this
            ' page's folder.
            ReportLocation = System.IO.Path.Combine(Server.MapPath("."), Session.Item("Version")) & System.IO.Path.DirectorySeparatorChar
        End If
        ' If the report is in neither location the user sees a message and no export is attempted.
        If Not System.IO.File.Exists(ReportLocation & "Change.rpt") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Each table in the report receives the same server, database and credentials from the
        ' session, so all of the report's tables are read through one connection definition.
        myReportDocument.Load(ReportLocation & "Change.rpt")
        myConnectionInfo.Password = Session.Item("ReportDBLoginIDPassword")
        myConnectionInfo.DatabaseName = Session.Item("ReportDatabase")
        myConnectionInfo.ServerName = Session.Item("ReportServerName")
        myConnectionInfo.UserID = Session.Item("ReportDBLoginID")
        Dim myTables As Tables = myReportDocument.Database.Tables
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each myTable In myTables
            myTableLogOnInfo = myTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            myTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next


        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        ' A GUID in "N" format (32 hex digits) makes the temp file name unique, so concurrent
        ' prints do not overwrite each other's output.
        Dim fileName As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf")

        Dim diskOpts As New DiskFileDestinationOptions
        diskOpts.DiskFileName = fileName


        ' Export settings send the result to the disk file above as PDF, not to the page's viewer
        ' control.
        Dim exportOpts As ExportOptions = myReportDocument.ExportOptions
        With exportOpts
            .DestinationOptions = diskOpts
            .ExportDestinationType = ExportDestinationType.DiskFile
            .ExportFormatType = ExportFormatType.PortableDocFormat
        End With

        paramField.ParameterFieldName = "ReportChangeID"
        paramDV.Value = ChangeID.Text
        paramField.CurrentValues.Add(paramDV)
        paramFields.Add(paramField)

        ' The report is filtered by the ChangeID text box value passed as the ReportChangeID
        ' parameter.
        myReportDocument.SetParameterValue("ReportChangeID", paramDV)

        ' The document is closed and disposed right after export because only the PDF file is
        ' needed from here on.
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()

        ' Clearing the response discards any page markup already buffered so that only PDF bytes
        ' are sent.
        Response.Clear()
        Response.Buffer = True

        Response.ContentType = "application/pdf"
        Response.WriteFile(fileName)
        Response.Flush()
        ' The file is deleted only after Flush, since WriteFile sends the file's contents at that
        ' point; SuppressContent prevents further output being appended.
        Response.SuppressContent = True
        File.Delete(fileName)
        Response.End()

        Exit Sub
ErrorHandler:
        ' On failure the report document is released before the shared error handling runs.
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
        ErrorHandlerForm(sender, e)
    End Sub
#End Region

#Region " Drop Down Lists "

    ''' <summary>
    ''' Repopulates the Implementor list with the agents in the newly selected implementor group
    ''' when that selection changes, or sends the user to the login page if the session has no
    ''' login.
    ''' </summary>
    Protected Sub ImplementorGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImplementorGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter Task_ImplementorGroupChanged")
        End If

        'Run a Query to update the combo box.
        If Not Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value is treated as an expired session.
            Dim TheResultSet As Recordset = New Recordset
            Dim MyReference
            MyReference = CreateObject("EasyAccess.biz")
            ' Joins group members to groups and agents, keeping only agents whose status is
            ' "Available" in the group whose name matches the selected text, ordered by AgentID.
            TheResultSet = MyReference.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(ImplementorGroup.SelectedItem.Text, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID and Agents.AgentStatus = 'Available'", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Implementor.Items.Clear()
            ' The blank first entry lets the form show no implementor chosen after the group
            ' changes.
            Implementor.Items.Add(" ")
            If TheResultSet.EOF = False Then
                ' The EOF test before the loop prevents a MoveNext on an empty result; rows with a
                ' null AgentID are skipped, and only AgentID is added to the list.
                Do
                    If Not IsDBNull(TheResultSet.Fields("AgentID").Value) Then _
                       Implementor.Items.Add(TheResultSet.Fields("AgentID").Value)
                    TheResultSet.MoveNext()
                Loop While TheResultSet.EOF = False
            End If
            TheResultSet.Close()
            MyReference = Nothing
            ' Focus returns to the Implementor list after the postback so the user can pick an
            ' agent next.
            SetFocus(Implementor)
        Else
            ' The query string flag lets the login page tell a timed-out session apart from a
            ' normal visit.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub

#End Region

#Region " Attributes "
    ''' <summary>
    ''' Opens the change attributes page after checking Read permission on the Change module and
    ''' saving pending edits.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write("<LI>Enter Attributes_Click")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
            ' This message is assembled from the session language value and the English text
            ' directly, not through an application-state lookup.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Session("Language") & " You do not have permission to view the Change and Configuration Management module."" " & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The save happens only after the permission check succeeds, so a denied user's edits stay
        ' on the current form.
        SaveDirtyData()
        Response.Redirect("ChangeAttributes.aspx")

        Exit Sub
ErrorHandler:
        ErrorHandlerForm(sender, e)
    End Sub
#End Region

End Class
