Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the form as a Contact row: an insert when DBID is empty and the login may create
    ''' contacts, otherwise an update by key and ContactID. The error handler is installed only when
    ''' Tracing is "False"; in other cases errors go to ASP.NET unhandled.
    ''' </summary>
    Private Sub SaveContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveContactButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Dim strContactID As String
        Dim strFieldSQLs(255) As Object
        Dim strFirstName, strLastName As String
        Dim createContact As Boolean
        Dim Obj As Object
        Dim strPhone As String
        Dim result As Object
        Dim Rst As ADODB.Recordset = New ADODB.RecordsetClass


        'Create the contact in .biz
        If DBID.Text = "" Then
            createContact = True
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to Create a new Contact. " & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        Else
            createContact = False
        End If

        'Validates user entries.
        If ContactID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the ContactID. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        ElseIf FirstName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the First Name of the Contact. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        ElseIf LastName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Last Name fo the Contact. " & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        ElseIf Phone.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Phone Number of the Contact. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        ElseIf Email.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the E-Mail Address of the Contact. " & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            strFirstName = FirstName.Text
            strLastName = LastName.Text
            strPhone = Phone.Text
            strContactID = ContactID.Text

            Obj = CreateObject("EasyAccess.biz")
            ' The existence check also runs for updates. It blocks only when DBID is empty, so
            ' editing a contact under its own ID is allowed.
            result = Obj.checkContactIDExists(strContactID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Obj = Nothing

            If result = True And DBID.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" A Contact with the same Contact ID already exists. Please specify a unique Contact ID. " & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            ' Empty fields become '' rather than NULL, unlike the agent save. Some columns are
            ' renamed: Company goes to CompanyName, Address to StreetAddress, ZIP to PCode and SLA
            ' to SLAName.
            If ContactID.Text <> "" Then
                strFieldSQLs(0) = "ContactID = '" & Replace(ContactID.Text, "'", "''") & "'"
            Else
                strFieldSQLs(0) = "ContactID = ''"
            End If

            If FirstName.Text <> "" Then
                strFieldSQLs(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
            Else
                strFieldSQLs(1) = "FirstName = ''"
            End If

            If LastName.Text <> "" Then
                strFieldSQLs(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
            Else
                strFieldSQLs(2) = "LastName = ''"
            End If

            If Company.Text <> "" Then
                strFieldSQLs(3) = "CompanyName = '" & Replace(Company.Text, "'", "''") & "'"
            Else
                strFieldSQLs(3) = "CompanyName = ''"
            End If

            If Address.Text <> "" Then
                strFieldSQLs(4) = "StreetAddress = '" & Replace(Address.Text, "'", "''") & "'"
            Else
                strFieldSQLs(4) = "StreetAddress = ''"
            End If

            ' SLA and State read SelectedItem directly. With nothing selected this raises, which
            ' ends up in the handler when it is installed.
            If SLA.SelectedItem.Text <> "" Then
                strFieldSQLs(5) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            Else
                strFieldSQLs(5) = "SLAName = ''"
            End If

            If City.Text <> "" Then
                strFieldSQLs(6) = "City = '" & Replace(City.Text, "'", "''") & "'"
            Else
                strFieldSQLs(6) = "City = ''"
            End If

            If State.SelectedItem.Text <> "" Then
                ' The test reads the State item's Text, but the stored value is its Value.
                strFieldSQLs(7) = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
            Else
                strFieldSQLs(7) = "StateProv = ''"
            End If

            If Country.Text <> "" Then
                strFieldSQLs(8) = "Country = '" & Replace(Country.Text, "'", "''") & "'"
            Else
                strFieldSQLs(8) = "Country = ''"
            End If

            If ZIP.Text <> "" Then
                strFieldSQLs(9) = "PCode = '" & Replace(ZIP.Text, "'", "''") & "'"
            Else
                strFieldSQLs(9) = "PCode = ''"
            End If

            If DBID.Text <> "" Then
                ' The key slot is filled only for updates. A DBID of 17 gives Contact_ID = 17, and
                ' an insert leaves an empty string in the slot.
                strFieldSQLs(10) = "Contact_ID = " & CLng(Val(DBID.Text))
            Else
                strFieldSQLs(10) = ""
            End If

            If Phone.Text <> "" Then
                strFieldSQLs(11) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
            Else
                strFieldSQLs(11) = "Phone = ''"
            End If

            If Fax.Text <> "" Then
                strFieldSQLs(12) = "Fax = '" & Replace(Fax.Text, "'", "''") & "'"
            Else
                strFieldSQLs(12) = "Fax = ''"
            End If

            If Pager.Text <> "" Then
                strFieldSQLs(13) = "Pager = '" & Replace(Pager.Text, "'", "''") & "'"
            Else
                strFieldSQLs(13) = "Pager = ''"
            End If

            If Email.Text <> "" Then
                strFieldSQLs(14) = "EMail = '" & Replace(Email.Text, "'", "''") & "'"
            Else
                strFieldSQLs(14) = "EMail = ''"
            End If

            ' Comments is cleared to '' on every save.
            strFieldSQLs(15) = "Comments = ''"

            ' Slot 16 is filled only when the ContactPassword session value differs from the
            ' ten-asterisk placeholder. Otherwise no ContactPassword assignment is sent.
            If Session("ContactPassword") <> "**********" Then
                strFieldSQLs(16) = "ContactPassword = '" & Replace(Password.Text, "'", "''") & "'"
            End If

            If Title.Text <> "" Then
                strFieldSQLs(17) = "Title = '" & Replace(Title.Text, "'", "''") & "'"
            Else
                strFieldSQLs(17) = "Title = ''"
            End If

            If Workstation.Text <> "" Then
                strFieldSQLs(18) = "Workstation = '" & Replace(Workstation.Text, "'", "''") & "'"
            Else
                strFieldSQLs(18) = "Workstation = ''"
            End If

            If Role.Text <> "" Then
                strFieldSQLs(19) = "Role = '" & Replace(Role.Text, "'", "''") & "'"
            Else
                strFieldSQLs(19) = "Role = ''"
            End If

            If Department.Text <> "" Then
                strFieldSQLs(20) = "DepartmentName = '" & Replace(Department.Text, "'", "''") & "'"
            Else
                strFieldSQLs(20) = "DepartmentName = ''"
            End If

            ' CompanyID is written as 0 on every save.
            strFieldSQLs(21) = "CompanyID = 0"

            If DBID.Text = "" Then 'Add Mode
                Obj = CreateObject("EasyAccess.biz")
                ' The key returned by EASave is written straight into DBID. A return of -1 is
                ' reported as an expired server licence.
                DBID.Text = Obj.EASave("Contact", "Contact_ID", strFieldSQLs, False, Session("LoginType"), Session("LoginID"), Session.SessionID)
                Obj = Nothing

                If DBID.Text = -1 Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Your current server license has expired. Please contact your .Biz Administrator. " & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If

                'Insert the contact into the current group for the user. 10/23/01
                Dim parameters(2) As Object, strReturn As String
                ' parameters has three slots. Slot 2 stays Nothing, and slot 1 holds the
                ' quote-doubled ContactID.
                parameters(0) = 4
                parameters(1) = Replace(ContactID.Text, "'", "''")

                Dim Obj1 As Object
                Obj1 = CreateObject("EasyAccess.biz")
                strReturn = Obj1.saveGroupMember(parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
                Obj1 = Nothing

                ' After an insert, the Contact page's session state is reset to show just this
                ' record: grid type Contact, a lock on the new key, and an exact ContactID filter.
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("RecordLockContactID")
                Session.Add("RecordLockContactID", DBID.Text)

                Session.Remove("ContactSearchCriteria")
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactID.Text, "'", "''") & "'")
                Session.Remove("LDAPContactPageIndex")
                DataGrid1.SelectedIndex = 0
                Session.Remove("HighlightedLDAPContactID")
                Session.Remove("RecordlockLDAPContactID")

                ' The redirect ends the request through ThreadAbortException, which the handler
                ' below lets pass silently.
                Response.Redirect("Contact.aspx")
            Else 'Edit Mode
                'The stored password is not shown here, so an empty box leaves it as it is.
                If Password.Text = "" Then strFieldSQLs(16) = Nothing
                Obj = CreateObject("EasyAccess.biz")
                ' The update matches both the numeric key and the ContactID text, in the same way
                ' as the agent update.
                result = Obj.EAUpdate(DBID.Text, "Contact", "Contact_ID = " & CLng(Val(DBID.Text)) & " And ContactID = '" & Replace(ContactID.Text, "'", "''") & "'", Session("LoginID"), strFieldSQLs, Session("LoginType"), Session("LoginID"), Session.SessionID)
                Obj = Nothing
            End If
        End If
        Exit Sub
ErrHandler:
        ' A ThreadAbortException from a redirect is not reported. Any other error shows a generic
        ' save failure.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Contact could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

End Class
