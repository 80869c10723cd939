' Code-behind for a Problem form page whose buttons either look up a record and jump to another
' page, or relate the locked Incident to the locked Problem. Each database call goes through a
' late-bound business object: EAGet reads matching rows, and EASave writes an array of "Field =
' value" strings. Session keys pass state between pages: search criteria, the "RecordLock…ID" of
' the current record, and first-load flags. The permission-checked handlers call SaveDirtyData
' before redirecting. When Session("Tracing") is "False", errors jump to PROC_EXIT and may be
' shown as a VBScript MsgBox; otherwise they are not trapped.
Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub ViewDepartment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewDepartment.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Dim lngDepartmentID As Long
        Dim strDepartmentName As String
        Dim objDepartment As Object
        Dim strCriteria As String

        Dim blnCheckValue As Boolean

        ' Single quotes in the login ID are doubled before the permission check, the same escaping
        ' every SQL fragment on this page uses.
        blnCheckValue = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")

        If blnCheckValue = False Then
            ' The message text comes from Application state, keyed by the session language
            ' followed by the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsDepartment As New ADODB.Recordset

        ' When the department's text is a single space, the lookup is skipped, but the
        ' initial-load flag, save and redirect below still run.
        If Me.Department.SelectedItem.Text <> " " Then
            If Trim(Me.CompanyDropDownList.SelectedItem.Text) <> "" Then
                ' Each filled-in drop-down adds one condition, and conditions after the first are
                ' joined with "and". For example, company "A'B" plus department "Sales" gives "
                ' CompanyName = 'A''B' and DepartmentName = 'Sales'".
                strCriteria = " CompanyName = '" & Replace(Me.CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If


            If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(strCriteria) = 0 Then
                    strCriteria = " BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    strCriteria = strCriteria & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Me.SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(strCriteria) = 0 Then
                    strCriteria = "SiteName  = '" & Replace(Me.SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    strCriteria = strCriteria & " and SiteName = '" & Replace(Me.SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Me.Organization.SelectedItem.Text) <> "" Then
                If Len(strCriteria) = 0 Then
                    strCriteria = "OrganizationName = '" & Replace(Me.Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    strCriteria = strCriteria & " And OrganizationName = '" & Replace(Me.Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Me.Department.SelectedItem.Text) <> "" Then
                If Len(strCriteria) = 0 Then
                    strCriteria = " DepartmentName = '" & Replace(Me.Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    strCriteria = strCriteria & " and DepartmentName = '" & Replace(Me.Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("DepartmentSearchCriteria")
            ' The Department page receives only a LIKE match on the department name, not the full
            ' strCriteria built above.
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Me.Department.SelectedItem.Text, "'", "''") & "%'")


            strDepartmentName = Me.Department.SelectedItem.Text

            objDepartment = CreateObject("EasyAccess.biz")

            ' The arguments are table, key column, WHERE text, row limit 9999, ORDER BY, then the
            ' caller's login type, login ID and session ID.
            rsDepartment = objDepartment.EAGet("Department", "DepartmentID", strCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Only the first matching row becomes the locked department. With no rows, any earlier
            ' RecordLockDepartmentID in the session stays as it was.
            If Not rsDepartment.EOF Then
                rsDepartment.MoveFirst()
                lngDepartmentID = rsDepartment.Fields("DepartmentID").Value

                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", lngDepartmentID)

            End If

            rsDepartment.Close()

            objDepartment = Nothing
        End If

        ' Setting this to False signals the Department page that this visit comes from a lookup
        ' rather than a fresh load.
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        SaveDirtyData()
        Response.Redirect("Department.aspx")

PROC_EXIT:
        ' Response.Redirect ends the request by throwing ThreadAbortException, which is routed
        ' here, so it is excluded. Other errors have their quotes doubled and line breaks turned
        ' into spaces so the text stays a valid VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub ContactIDLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactIDLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Dim objContact As Object
        Dim rsContact As ADODB.Recordset

        Dim blnCheckValue As Boolean

        blnCheckValue = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")

        If blnCheckValue = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Pending edits are saved before any session state is changed, so they happen even if no
        ' contact is selected.
        SaveDirtyData()

        ' SelectedItem is Nothing when the list has no selection, so this guard prevents a null
        ' reference on .Value.
        If Not IsNothing(Me.ContactID.SelectedItem) Then
            If Trim(Me.ContactID.SelectedItem.Value) <> "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                ' The contact search matches on the item's Value, while the LDAP search below uses
                ' its Text.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(Me.ContactID.SelectedItem.Value, "'", "''") & "'")

                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                rsContact = New ADODB.Recordset
                objContact = CreateObject("EasyAccess.biz")
                rsContact = objContact.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Me.ContactID.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rsContact.EOF Then
                    rsContact.MoveFirst()

                    Session.Remove("RecordLockContactID")
                    ' The stored lock is the numeric Contact_ID of the first row, not the
                    ' ContactID string used to search.
                    Session.Add("RecordLockContactID", rsContact.Fields("Contact_ID").Value)

                End If
                rsContact.Close()


                objContact = Nothing

            End If

        End If

        ' Either way a redirect follows, even when no contact was selected. The LDAP filter is a
        ' prefix match on sAMAccountName, with the text escaped for LDAP filter syntax.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(Me.ContactID.SelectedItem) Then
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(Me.ContactID.SelectedItem.Text) & "*)) ")
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

' Unlike ViewDepartment_Click, errors trapped here show no message.
PROC_EXIT:
    End Sub

    Private Sub YesReproduce_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles YesReproduce.CheckedChanged
        ' Only this box's change is handled. Checking it clears NoReproduce, and clearing it
        ' checks NoReproduce, so exactly one of the two ends up checked.
        If YesReproduce.Checked = True Then
            NoReproduce.Checked = False
        Else
            NoReproduce.Checked = True
        End If
    End Sub

    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        ' The script focuses the control by its rendered ClientID, which can differ from the
        ' server ID inside naming containers.
        Dim focusScript = "<script language='javascript'>" &
        "document.getElementById('" + ctrl.ClientID + "').focus();</script>"

        ' Registration uses the fixed key "FocusScript", so within one request only the first
        ' SetFocus call's script is emitted.
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub RelateIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelateIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

        Dim strCriteria() As Object
        Dim strCreateDate As String
        Dim objAssociation As Object
        Dim objCommand As Object
        Dim rsProblem As Object

        ' A missing LoggedIn value is treated as a timed-out session and sent to the login page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The array has slots 0 to 255. Slots 0 to 11 are filled with "Field = value" strings for
        ' EASave.
        ReDim strCriteria(255)

        Dim rsAssociation As New ADODB.Recordset

        ' A Problem lock and an Incident lock are both required here.
        If Session("RecordLockProblemID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating a Problem in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("RecordLockIncidentID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating an Incident in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The selected Status is checked here, but strCriteria(8) always stores 'Current'.
        If Trim(Me.Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strCriteria(0) = "PrimaryAssociationType = 'Related To'"
        strCriteria(1) = "SecondaryAssociationType = 'Related To'"

        Dim dtNow As Date = Now
        ' The parts are not zero-padded. For example, month 3, day 7 at 9:05:02 produces "-3-7
        ' 9:5:2" after the year.
        strCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        strCriteria(2) = "EAModuleID = " & Session("RecordLockProblemID")
        strCriteria(3) = "EAModule = 'Problem'"
        ' Each association is stored with a description of the link as seen from each side.
        strCriteria(4) = "SecondaryDescription = 'Incident " & Session("RecordLockIncidentID") & " Related to Problem " & Session("RecordLockProblemID") & "'"
        strCriteria(5) = "AssociatedEAModuleID = " & Session("RecordLockIncidentID")
        strCriteria(6) = "AssociatedEAModule = 'Incident'"
        strCriteria(7) = "PrimaryDescription = 'Problem " & Session("RecordLockProblemID") & " Related to Incident " & Session("RecordLockIncidentID") & "'"
        strCriteria(8) = "Status = 'Current'"
        strCriteria(9) = "Description = 'Incident to Problem Relationship'"

        objAssociation = CreateObject("EasyAccess.biz")

        ' A limit of 1 row is enough to test whether this same Problem-to-Incident "Related To"
        ' link already exists, so relating twice is refused.
        rsAssociation = objAssociation.EAGet("Association", "AssociationID", "PrimaryAssociationType = 'Related To' And SecondaryAssociationType = 'Related To' And EAModule = 'Problem' And EAModuleID = " & Session("RecordLockProblemID") & " And AssociatedEAModuleID = " & Session("RecordLockIncidentID") & " And AssociatedEAModule = 'Incident' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not rsAssociation.EOF Then
            rsAssociation.Close()
            objAssociation = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Incident has already been Related to this Problem.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsAssociation.Close()
        objAssociation = Nothing

        ' Submitter and CreateDate are added only after the duplicate check passes, just before
        ' saving.
        strCriteria(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        strCriteria(11) = "CreateDate = '" & strCreateDate & "'"

        objCommand = CreateObject("EasyAccess.biz")

        rsProblem = objCommand.EASave("Association", "AssociationID", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objCommand = Nothing

        ' Clearing the cached association search, highlight and lock keys makes the Problem's
        ' association list rebuild with the new row.
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")

        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Incident has been related to this Problem successfully.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

PROC_EXIT:
    End Sub

End Class
