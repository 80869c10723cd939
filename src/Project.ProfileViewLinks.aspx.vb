' Code-behind for a project page that handles navigation, permission-gated jumps to related
' contact and company records, and cascading category lists. Each database read creates the
' late-bound business object, passes it the session's login type, login ID and session ID, and
' releases it afterwards. The contact and company jumps put search criteria, record-lock IDs and
' redirect flags into Session before redirecting, so the target page can open on the chosen
' record. Most handlers turn on On Error only when Session("Tracing") is "False"; otherwise errors
' propagate.
Imports ADODB 
Imports System.Web.Mail
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Web.UI.WebControls

Partial Class Project
    Inherits System.Web.UI.Page
#Region "Declarations"

#End Region

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' LDAP logins are not checked by the person's own ID: the login type itself becomes the ID
        ' that permissions are checked against.
        If Session("LoginType")  = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType")  = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        
        Dim DBControl As Object = CreateObject("EasyAccess.biz")
        ' If the call throws while the handler is on, control skips to ErrorHandler and the
        ' function returns the Boolean default, False, so a failure counts as denied.
        CheckPermissions = DBControl.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        DBControl = Nothing
ErrorHandler:
    End Function

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Abandon()
        Response.redirect("Login.aspx")
ErrorHandler:
    End Sub
    'Verify that the current Loginid is active
    Function StillLoggedIn() As Boolean

         If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim AgentID As String
        Dim RecordsetTemp As Recordset
        Dim LoginGood As Boolean
        Dim bizObject As Object

        ' Apostrophes are doubled so the ID can sit inside the quoted literal of the filter string
        ' built below.
        AgentID = Replace(Session("LoginID"), "'", "''")
        
        bizObject = CreateObject("EasyAccess.biz")
        RecordsetTemp = bizObject.EAGet("Agents","Status","AgentID ='" & AgentID & "'",1,"AgentID Asc",Session("LoginType"),Session("LoginID"),Session.SessionID)

        ' With no Agents row, the same ID is looked up in LDAPLogin. In that table a null Status
        ' counts as logged in, while in Agents a null Status counts as logged out.
        If RecordsetTemp.EOF Then
            LoginGood = False
            RecordsetTemp.Close()
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz")
            RecordsetTemp = bizObject.EAGet("LDAPLogin","Status","LDAPLoginID ='" & AgentID & "'",1,"LDAPLoginID Asc",Session("LoginType"),Session("LoginID"),Session.SessionID)
            If RecordsetTemp.EOF Then
                LoginGood = False
            Else
                If Not IsDBNull(RecordsetTemp.Fields("Status").Value) AndAlso RecordsetTemp.Fields("Status").Value = "Logged Out" Then
                    LoginGood = False
                Else
                    LoginGood = True
                End If
            End If
        Else
            RecordsetTemp.MoveFirst
            If IsDBNull(RecordsetTemp.Fields("Status").Value) Then
                LoginGood = False
            Else
                If RecordsetTemp.Fields("Status").Value = "Logged Out" Then
                    LoginGood = False
                Else
                    LoginGood = True
                End If
            End If
            
        End If
        ' Closes whichever recordset is current; in the fallback branch the Agents recordset was
        ' already closed at 56.
        RecordsetTemp.Close()
        bizObject = Nothing

ErrorHandler:
        ' The label sits before the return, so an error anywhere above still returns LoginGood,
        ' which stays False unless a branch set it.
        Return LoginGood
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Response.Redirect ends the response, so SaveDirtyData must run first or it never runs.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The console target is read from Session, so this redirect goes wherever the session says
        ' the console page is.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        SaveDirtyData()
        Response.Redirect("ProjectAssociations.aspx")
    End Sub

    Private Sub ViewAssigneeProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewAssigneeProfile.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
        Else
            ' The message text is looked up in Application state by the session language joined
            ' with the English sentence, and is written out as a client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=" & """vbscript"">" & "MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        SaveDirtyData()
        Dim RecordsetTemp As ADODB.Recordset
        Dim DBControl As Object
        
        ' Contact session state is reset only when a non-blank assignee is selected; with a blank
        ' selection the earlier criteria remain and the redirect below still happens.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Not Trim(AssignedTo.SelectedItem.Value) = "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                
                Session.Remove("ContactSearchCriteria")
                ' The criteria is stored as a SQL condition string with doubled apostrophes, for
                ' the contact page to use as its filter.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                
                RecordsetTemp = New ADODB.Recordset()
                DBControl = CreateObject("EasyAccess.biz")
                ' Up to 9999 rows may come back, but only the first row's Contact_ID is used as
                ' the record to lock.
                RecordsetTemp = DBControl.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


                If Not RecordsetTemp.EOF Then
                    RecordsetTemp.MoveFirst()

                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", RecordsetTemp.Fields("Contact_ID").Value)
                End If
                RecordsetTemp.Close()
                DBControl = Nothing
            End If
        End If

        If Session("ContactViaLDAP")  = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(AssignedTo.SelectedItem) Then
                ' The assignee's display text is escaped before the trailing * is added, so the
                ' filter prefix-matches the name while any * typed in the name stays literal. For
                ' example, "Lee (x)" becomes "(& (sAMAccountName=Lee \28x\29*) )".
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(AssignedTo.SelectedItem.Text) & "*) )")
            End If

            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:

        ' Response.Redirect ends the request by raising ThreadAbortException, which lands here
        ' under On Error; only other errors are shown. Quotes in the description are doubled and
        ' line breaks become spaces so the VBScript string literal stays on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Replaces each filter metacharacter with a backslash and its two-digit hex code and copies
    ''' every other character as is. For example, "a*b\c" becomes "a\2ab\5cc". Nothing gives an
    ''' empty string.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Dim Builder As New System.Text.StringBuilder()
        For Each Ch As Char In Value
            Select Case Ch
                Case "\"c
                    Builder.Append("\5c")
                Case "*"c
                    Builder.Append("\2a")
                Case "("c
                    Builder.Append("\28")
                Case ")"c
                    Builder.Append("\29")
                Case ChrW(0)
                    Builder.Append("\00")
                Case Else
                    Builder.Append(Ch)
            End Select
        Next
        Return Builder.ToString()
    End Function

    Private Sub Tier2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Redirect ends the request here, so the code below runs only for a live session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RecordsetTemp As New Recordset
        Dim DBControl As Object

        If Not IsNothing(Tier2.SelectedItem) Then
            ' Tier3 is rebuilt from scratch with a leading blank entry, so the user can leave the
            ' platform unselected.
            Tier3.Items.Clear()
            Tier3.Items.Add("")

            DBControl = CreateObject("EasyAccess.biz") 'Create object on server
            ' Platforms are filtered by the product text in Tier1 and the selected version in
            ' Tier2, each trimmed and with apostrophes doubled.
            RecordsetTemp = DBControl.EASelect("Select Distinct Platform FROM Categorizations " & _
                "WHERE Product = '" & Trim(Replace(Tier1.Text, "'", "''")) & _
                "' and Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & _
                "' Order by Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RecordsetTemp.EOF = False Then
                Do While RecordsetTemp.EOF = False
                    ' Each platform is used as both the item's text and its value.
                    Tier3.Items.Add(New ListItem(RecordsetTemp.Fields("Platform").Value, RecordsetTemp.Fields("Platform").Value))
                    RecordsetTemp.MoveNext
                Loop
            End If

            RecordsetTemp.Close
            DBControl = Nothing
        End If
ErrorHandler:

    End Sub

    Private Sub Tier3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim DBControl As Object
        Dim RecordsetTemp As New Recordset
        Dim Platform

        ' And evaluates both operands, so a missing selection raises an error and control goes to
        ' ErrorHandler instead of the Else branch. A blank value, such as the leading blank entry,
        ' takes the Else branch.
        If Not IsNothing(Tier3.SelectedItem.Text) And Not Trim(Tier3.SelectedItem.Value).Length = 0 Then
            Platform = Tier3.SelectedItem.Text
            Tier4.Items.Clear()

            ' The leading entry here is a single space, not an empty string.
            Tier4.Items.Add(" ")
            DBControl = CreateObject("EasyAccess.biz") 'Create object on server
            ' DB choices depend only on the platform within the Asset module; the product and
            ' version are not part of this filter.
            RecordsetTemp = DBControl.EASelect("Select Distinct DB FROM Categorizations WHERE " & _
                                               "EAModule = 'Asset' AND Platform = '" & Replace(Trim(CStr(Platform)), "'", "''") & "' " & _
                                               "ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RecordsetTemp.EOF = False Then
                Do While RecordsetTemp.EOF = False
                    Tier4.Items.Add(New ListItem(RecordsetTemp.Fields("DB").Value, RecordsetTemp.Fields("DB").Value))
                    RecordsetTemp.MoveNext
                Loop
            End If
            RecordsetTemp.Close
            DBControl = Nothing

        Else
            ' With a blank platform, Tier3 is refilled from the version alone and Tier4 is
            ' emptied, so no DB stays listed for a platform that is no longer chosen.
            Tier3.Items.Clear()
            Tier3.Items.Add("")

            DBControl = CreateObject("EasyAccess.biz") 'Create object on server
            RecordsetTemp = DBControl.EASelect("Select Distinct Platform FROM Categorizations " & _
                                               "WHERE EAModule = 'Asset' AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' " & _
                                               "ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RecordsetTemp.EOF = False Then
                Do While RecordsetTemp.EOF = False
                    Tier3.Items.Add(New ListItem(RecordsetTemp.Fields("Platform").Value, RecordsetTemp.Fields("Platform").Value))
                    RecordsetTemp.MoveNext
                Loop
            End If
            RecordsetTemp.Close
            DBControl = Nothing

            Tier4.Items.Clear()


        End If

ErrorHandler:

    End Sub

    Private Sub MfgProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        ' Goes to the company page without setting any company search state, so that page uses
        ' whatever is already in Session.
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub SupplierProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub ViewCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewCompany.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
        Else
            ErrorMessage.Text = "<script language=" & """vbscript"">" & "MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim CompanyID As Long
        Dim CompanyName As String
        If Not Trim(Company.SelectedItem.Text) = "" Then

            Session.Remove("CompanySearchCriteria")
            ' The list page gets a substring match on the name, with apostrophes doubled for the
            ' LIKE literal.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Company.SelectedItem.Text, "'", "''") & "%'")

            Dim RecordsetTmp As New recordset
            CompanyName = Company.SelectedItem.Text
            Dim DBControl As Object = CreateObject("EasyAccess.biz")
            ' An exact name match fetches the ID to lock; if several companies share the name,
            ' only the first row by name order is used.
            RecordsetTmp = DBControl.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'","''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RecordsetTmp.EOF = False Then
                RecordsetTmp.MoveFirst
                CompanyID = RecordsetTmp.Fields("CompanyID").value 

                Session.Remove ("RecordLockCompanyID")
                ' The lock ID and redirect flag are set only when the name exists, so an unknown
                ' name still reaches the page with just the LIKE criteria.
                Session.Add("RecordLockCompanyID", CompanyID)

                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")

            End If
            RecordsetTmp.Close
            DBControl = Nothing

        Else
            Session.Remove("CompanySearchCriteria")
            ' A blank selection stores a condition that is always true, so the company page lists
            ' all companies.
            Session.Add("CompanySearchCriteria", "1=1")

        End If

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        ' Highlight and page index are cleared and InitialLoad is set to False, so the grid starts
        ' fresh on the criteria just stored.
        Session.Add("CompanyInitialLoad", False)

        SaveDirtyData()
        Response.Redirect("Company.aspx")

ErrorHandler:
        ' As in the contact handler, the abort raised by the redirect is ignored and any other
        ' error is shown as a critical message box.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
