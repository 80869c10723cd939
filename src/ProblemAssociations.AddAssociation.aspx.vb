Partial Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Checks the association form, refuses duplicates, then inserts a new association or updates
    ''' the one whose ID is in AssociationDBID. It then clears the form and reloads the page. Each
    ''' failed check writes a message box script to ErrorMessage and leaves before anything is
    ''' written.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

        ' Errors are trapped only when the Tracing flag is exactly "False". For any other value
        ' they reach the caller unhandled.
        If Session("Tracing") = "False" Then On Error GoTo NoTrap

        ' A lapsed session goes to the login page. When the trap is set, the ThreadAbortException
        ' that the redirect raises jumps to NoTrap, where the message check ignores it.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Each slot holds one "Column = value" text that the save or update call writes. Only
        ' slots 0 to 11 are filled.
        Dim vValues(255) As Object
        Dim vResponse As Object
        Dim UpdateHandle As Object
        Dim SearchHandle As Object
        Dim Result As New ADODB.Recordset
        Dim CreateDate As String

        ' The message texts are looked up in the application table under the session language, a
        ' space, then the English sentence.
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an EAModule to Associate with this Problem.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated ProblemID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        ' EAModuleID is put into the queries and values below without quotes, so only numeric text
        ' gets past this check.
        If EAModuleID.Text = "" Or Not IsNumeric(EAModuleID.Text) Then
            ErrorMessage.Text = "<script language=""vbscript""" & ">MsgBox """ & Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function " & "to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The problem record lock held in the session gives the EAModuleID of the association.
        ' Without one, nothing can be saved.
        If Session("RecordLockProblemID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must be updating a Problem in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Association Type. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The selected type's Value is stored as the primary type and its Text as the secondary
        ' type.
        If Not IsNothing(AssociationType.SelectedItem) Then
            vValues(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            vValues(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            vValues(0) = "PrimaryAssociationType = ''"
            vValues(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now
        ' Builds the timestamp without zero padding. For example, hour 14, minute 5 and second 9
        ' give "14:5:9".
        CreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)


        vValues(2) = "EAModuleID = " & Session("RecordLockProblemID")
        vValues(3) = "EAModule = 'Problem'"
        ' The descriptions are cut to 50 characters before quotes are doubled, so each stored
        ' description is at most 50 characters.
        vValues(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        vValues(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        vValues(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        vValues(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        vValues(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        vValues(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        ' This check runs after the values are built but before any query. A Problem association
        ' whose ID text equals the locked problem ID is refused.
        If AssociatedEAModule.SelectedItem.Text = "Problem" And EAModuleID.Text = Session("RecordLockProblemID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You cannot Associate a Problem to itself. Please select another Item to Associate.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty AssociationDBID means a new association. Otherwise it holds the ID of the
        ' association being edited.
        If Trim(AssociationDBID.Text) = "" Then

            SearchHandle = CreateObject("EasyAccess.biz")
            ' Any row with the same types, modules, IDs and status blocks the insert. Descriptions
            ' are not compared, so two associations that differ only in description count as
            ' duplicates.
            Result = SearchHandle.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Problem' And EAModuleID = " & Session("RecordLockProblemID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not Result.EOF Then
                Result.Close()
                SearchHandle = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            Result.Close()
            SearchHandle = Nothing

            ' New rows record the submitter and create date in slots 10 and 11. Updates use the
            ' same two slots for the last-modified values.
            vValues(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            vValues(11) = "CreateDate = '" & CreateDate & "'"

            UpdateHandle = CreateObject("EasyAccess.biz")
            vResponse = UpdateHandle.EASave("Association", "AssociationID", vValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            UpdateHandle = Nothing

        Else

            ' AssociationDBID goes into the SQL unquoted, so non-numeric text ends the handler
            ' without a message.
            If Not IsNumeric(AssociationDBID.Text) Then Exit Sub

            SearchHandle = CreateObject("EasyAccess.biz")
            ' This is the same duplicate search as for an insert, but it leaves out the row being
            ' edited. Saving that row again with unchanged values therefore does not match itself.
            Result = SearchHandle.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Problem' And EAModuleID = " & Session("RecordLockProblemID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not Result.EOF Then
                Result.Close()
                SearchHandle = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            Result.Close()
            SearchHandle = Nothing

            vValues(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            vValues(11) = "LastModifiedDate = '" & CreateDate & "'"

            UpdateHandle = CreateObject("EasyAccess.biz")
            vResponse = UpdateHandle.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), vValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            UpdateHandle = Nothing

        End If


        AssociationDBID.Text = vResponse

        ' Removing these keys drops the highlight, the search criteria and the association record
        ' lock, so the reloaded page starts with nothing selected.
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")

        ' The first saved-criteria entry is selected and blanked rather than removed, so the list
        ' keeps its length.
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        ' The form goes back to its first entries. Delete is enabled again with its translated
        ' caption, and the Yes and No confirm buttons stay off until a delete is asked for.
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' Reloading through a redirect makes the browser fetch the page with a GET, so a refresh
        ' does not post the form a second time.
        Response.Redirect("ProblemAssociations.aspx")

NoTrap:
        ' The Err.Number test stops a message from showing when control only falls through to this
        ' label. Double quotes in the error text become single quotes and line breaks become
        ' spaces, so the VBScript string stays closed and on one line.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

End Class
