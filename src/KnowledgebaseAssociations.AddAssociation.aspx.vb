Partial Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    'Add button on click event handler
    Private Sub AddAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

        ' Errors are trapped only when tracing is "False". The redirects in this handler then end
        ' in Error_Handler, which stays silent for them.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        'Check to see if user is still logged in
        If Session("LoggedIn") Is Nothing Then
            ' The redirect ends the request, so a timed-out session never reaches the checks
            ' below.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Create Fields Array
        Dim Fields(255)
        ' The empty recordset created here is replaced by the result of EAGet in either branch.
        Dim AssociationExist As New ADODB.Recordset
        Dim CreateAssociation
        Dim CreateDateString As String
        Dim biz, biz1
        Dim AssociatedModuleIDNumber As Long
        Dim AssociationIDNumber As Long

        'Check to see if user is creating an Association with a blank Associated Item
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ' Each check shows its own message and returns at the first failure, so the user sees
            ' one problem at a time.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an EAModule to Associate with this Knowledgebase.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if user is creating an Association with a blank Associated Item ID
        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Associated Knowledgebase ID "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if user is adding an Association with a blank EAModule ID
        If EAModuleID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the Associated EAModule ID. Use the Search function to select an Item.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if the Associated EAModule ID is a number
        If Not Long.TryParse(EAModuleID.Text, AssociatedModuleIDNumber) Then
            ' The parsed number is not used afterwards. The check only ensures that
            ' EAModuleID.Text, which is placed into SQL without quotes, is a whole number.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter a numeric Associated EAModule ID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if user is creating an Association without a Knowledgebase being updated
        If Session("RecordLockKBID") Is Nothing Then
            ' The knowledgebase under edit comes from the record lock in the session, and it
            ' becomes the association's own EAModuleID.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be updating a Knowledgebase in order to create Associations.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if user is creating an Association with a blank Association Type
        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Association Type. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if user is creating an Association with a blank Status
        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Status of the Association. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Populate fields since all information exists to create the Association
        If Not IsNothing(AssociationType.SelectedItem) Then
            ' The selected type's Value is stored as the primary type and its Text as the
            ' secondary type. The duplicate checks below match both.
            Fields(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            Fields(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            Fields(0) = "PrimaryAssociationType = ''"
            Fields(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now()
        ' Date parts are joined without padding, so a time of 9:07:03 is written as "9:7:3".
        CreateDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        ' The session id is inserted as a bare number, while the module name is a fixed quoted
        ' literal.
        Fields(2) = "EAModuleID = " & Session("RecordLockKBID")
        Fields(3) = "EAModule = " & "'KnowledgeBase'"
        ' The text is cut to 50 characters before quotes are doubled, so the stored value is at
        ' most 50 characters even though the literal may be longer.
        Fields(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        Fields(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        Fields(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        Fields(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        Fields(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Fields(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        'Check to see if the user is associating the Knowledgebase with itself.
        If AssociatedEAModule.SelectedItem.Text = "KnowledgeBase" And EAModuleID.Text = Session("RecordLockKBID") Then
            ' This check runs after the fields are built but before any business call, so a
            ' self-association writes nothing.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot Associate the Knowledgebase to itself. Please select another item to Associate.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if we are creating a new Association
        If Trim(AssociationDBID.Text) = "" Then
            'Check to see if the Association exist so duplicate Associations are not created
            biz = CreateObject("EasyAccess.biz")

            ' An existing association counts as a duplicate when type, module, ids and status all
            ' match. The description fields are not compared, so a different description alone
            ' does not make it unique.
            With biz
                AssociationExist = .EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & _
                 "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'KnowledgeBase' And EAModuleID = " & Session("RecordLockKBID") & _
                " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & _
                 "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            'Check to see if the Association Record exist 
            If Not AssociationExist.EOF Then
                ' The recordset is closed and the business object released before the message, on
                ' both the duplicate and the clear path.
                AssociationExist.Close()
                biz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                'Close the recordset as no duplicate Association exists
                AssociationExist.Close()
                biz = Nothing
            End If

            ' Slots 10 and 11 hold creation data for a new record. The update branch reuses the
            ' same two slots for modification data.
            Fields(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Fields(11) = "CreateDate = '" & CreateDateString & "'"

            biz1 = CreateObject("EasyAccess.biz")

            With biz1
                ' EASave inserts the row keyed on AssociationID, and its return value is then
                ' copied into AssociationDBID.
                CreateAssociation = .EASave("Association", "AssociationID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            biz1 = Nothing

        Else
            'Check to see if the Association ID is a number
            If Not Long.TryParse(AssociationDBID.Text, AssociationIDNumber) Then
                ' The association id must be numeric because it is placed unquoted into both the
                ' duplicate test and the update key.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a valid Association.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            'Check to see if the Association exist so duplicate Associations are not created
            biz = CreateObject("EasyAccess.biz")

            With biz
                ' This is the same duplicate test as for a new record, except that it excludes the
                ' row being edited. Saving an association with no changes therefore does not
                ' report itself as a duplicate.
                AssociationExist = .EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & _
                 "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'KnowledgeBase' And EAModuleID = " & Session("RecordLockKBID") & _
                " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & _
                 "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            'Check to see if the Association Record exist 
            If Not AssociationExist.EOF Then
                AssociationExist.Close()
                biz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There is already an Association with the same values. Please specify an unique Association.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                'Close the recordset as no duplicate Association exists
                AssociationExist.Close()
                biz = Nothing
            End If

            Fields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Fields(11) = "LastModifiedDate = '" & CreateDateString & "'"

            biz1 = CreateObject("EasyAccess.biz")

            With biz1
                ' The update is keyed on AssociationID, with the login id passed in the record
                ' mode argument.
                CreateAssociation = .EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            biz1 = Nothing
        End If

        AssociationDBID.Text = CreateAssociation

        ' Removing the selection, highlight and record lock keys makes the page reload with no
        ' association chosen.
        Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")
        Session.Remove("KnowledgeBaseAssociationSearchCriteria")
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("RecordLockKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseAssociationSearchCriteria")

        'Clean screen after creating Associations
        If PreSavedCriteria.Items.Count > 0 Then
            ' The first saved-criteria entry is selected and its text and value are blanked, so
            ' the list shows no criteria.
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""

        ' The delete button is returned from its "Are you sure?" state, and the Yes and No buttons
        ' are turned off.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The redirect reloads the page, which ends this request. The Exit Sub after it is reached
        ' only while tracing is enabled and the abort is not trapped.
        Response.Redirect("KnowledgeBaseAssociations.aspx")
        Exit Sub

Error_Handler:
        ' The ThreadAbortException from a successful redirect is skipped, so only a real failure
        ' shows this message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Association could not be saved. Please try again.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' The first click deletes nothing. After a selection check and a permission check, it switches
    ''' the buttons to a confirmation state, where Yes and No take over.
    ''' </summary>
    Private Sub DeleteAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociation.Click

        If IsNothing(Session("RecordLockKnowledgeBaseAssociationID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Association to Delete.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check user permission
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") Then
            ' Permission is checked with the login id after its single quotes are doubled.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to delete a Knowledgebase Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            DeleteAssociation.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteAssociation.Enabled = False
            No.Enabled = True
            Yes.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Cancelling restores the delete button's label and state and turns the confirmation buttons
    ''' off again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent holds the given permission for the module. When
    ''' an error is trapped, the function falls through with its default value, False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        ' Both LDAP login types are checked under one shared agent name in place of the individual
        ' login id.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim biz = CreateObject("EasyAccess.biz")

        With biz
            ' The result comes from a late-bound call, so a missing member or argument mismatch is
            ' raised only at run time.
            CheckPermissions = .CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        biz = Nothing

' On success, control passes through this label to Exit Function, so the value already assigned is
' returned unchanged.
Error_Handler:
        Exit Function
    End Function

End Class
