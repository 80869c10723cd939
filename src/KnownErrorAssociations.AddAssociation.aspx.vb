Partial Class KnownErrorAssociations
  Inherits System.Web.UI.Page


  ''' <summary>
  ''' Saves the association form as a new row when AssociationDBID is blank, or updates the row
  ''' whose ID it holds. It first validates the inputs and rejects duplicates. On success it clears
  ''' the form and the related session keys, then redirects back to this page.
  ''' </summary>
  Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click


    ' When tracing is "False", errors jump to ErrHandler and are shown as a message box; any other
    ' value leaves errors unhandled so they surface normally.
    If Session("Tracing") = "False" Then On Error GoTo ErrHandler
    ' Response.Redirect ends the request by raising a ThreadAbortException, which is why
    ' ErrHandler filters that exception out.
    If Session("LoggedIn") Is Nothing Then
      Response.Redirect("Login.aspx?SessionTimeout=True")
    End If

    ' strwhere holds "Field = value" pairs that are handed to the save or update call; only slots
    ' 0 to 11 are filled and the rest stay Nothing.
    Dim strwhere(255) As Object
    Dim associationID, bizObject, lookupBizObject As Object
    Dim dtmCreateDate As String

    Dim objRS As New ADODB.Recordset

    ' Validation stops at the first failure and writes a client-side VBScript MsgBox into
    ' ErrorMessage. Each message text is looked up in Application state under the session language
    ' followed by a space and the English sentence.
    If AssociatedEAModule.SelectedItem.Text = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an EAModule to Associate with this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    ElseIf Trim(AssociatedID.Text) = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Associated IncidentID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    ElseIf EAModuleID.Text = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function " & _
                          "to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    ElseIf Session("RecordLockKnownErrorID") Is Nothing Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating a Known Error in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    ElseIf Trim(AssociationType.SelectedItem.Text) = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Association Type. Use the Search function " & _
                          "to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub
    ElseIf Trim(Status.SelectedItem.Text) = "" Then
      ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
      Exit Sub

    Else

      ' One dropdown entry supplies both halves of the pair: its Value is stored as the primary
      ' type and its Text as the secondary type.
      If IsNothing(AssociationType.SelectedItem) = False Then
        strwhere(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
        strwhere(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
      Else
        strwhere(0) = "PrimaryAssociationType = ''"
        strwhere(1) = "SecondaryAssociationType = ''"
      End If

      ' Now is read once so that every date part comes from the same instant; the parts are not
      ' zero-padded, so minute 5 is written as "5", not "05".
      Dim dtNow As Date = Now
      dtmCreateDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

      strwhere(2) = "EAModuleID = " & Session("RecordLockKnownErrorID")
      strwhere(3) = "EAModule = 'KnownError'"
      ' Descriptions are cut to their first 50 characters before quoting, and Replace doubles
      ' single quotes so each value stays inside its SQL string literal.
      strwhere(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
      ' CLng raises an error for non-numeric text, which reaches ErrHandler when tracing is
      ' "False".
      strwhere(5) = "AssociatedEAModuleID = " & CLng(EAModuleID.Text)
      strwhere(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
      strwhere(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
      strwhere(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
      strwhere(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

      ' Blocks linking the Known Error to itself, which is detected when the associated module is
      ' KnownError and the associated ID equals the locked record's ID.
      If AssociatedEAModule.SelectedItem.Text = "KnownError" And _
          EAModuleID.Text = Session("RecordLockKnownErrorID") Then

        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You cannot Associate an Item to itself. Please select another Item to Associate.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub

      Else

        'Check whether the Association being added already exists before saving it (Clearly identifies the duplicate)
        If Trim(AssociationDBID.Text) = "" Then
          ' A blank AssociationDBID means a new association. The lookup searches for an existing
          ' row with the same types, parent, associated item and status, and asks for at most 1
          ' row.
          lookupBizObject = CreateObject("EasyAccess.biz")
          objRS = lookupBizObject.EAGet( _
              "Association", _
              "AssociationID", _
              "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And " & _
              "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And " & _
              "EAModule = 'KnownError' And " & _
              "EAModuleID = " & Session("RecordLockKnownErrorID") & " And AssociatedEAModuleID = " & _
              CLng(EAModuleID.Text) & " And " & _
              "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And " & _
              "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", _
              1, _
              "AssociationID Asc", _
              Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
          ' Any returned row means a duplicate, so the recordset is closed and the save is
          ' abandoned before anything is written.
          If Not objRS.EOF() = True Then
            objRS.Close()
            lookupBizObject = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
          End If
          objRS.Close()
          lookupBizObject = Nothing
          ' Slots 10 and 11 depend on the path taken: an insert records Submitter and CreateDate,
          ' while an update records LastModifiedBy and LastModifiedDate, both using the timestamp
          ' built above.
          strwhere(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
          strwhere(11) = "CreateDate = '" & dtmCreateDate & "'"

          bizObject = CreateObject("EasyAccess.biz")
          ' The value returned by EASave is kept as associationID and copied into AssociationDBID
          ' after the branch.
          associationID = bizObject.EASave( _
              "Association", _
              "AssociationID", _
              strwhere, _
              Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
          bizObject = Nothing

        Else
          'Check whether the Association being updated already exists before updating it (Clearly identifies the duplicate)
          lookupBizObject = CreateObject("EasyAccess.biz")
          ' The update path runs the same duplicate lookup but excludes the row being edited
          ' through Not AssociationID, so saving a row over itself with unchanged values does not
          ' count as a duplicate.
          objRS = lookupBizObject.EAGet( _
          "Association", _
          "AssociationID", _
          "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And " & _
          "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And " & _
          "EAModule = 'KnownError' And " & _
          "EAModuleID = " & Session("RecordLockKnownErrorID") & " And AssociatedEAModuleID = " & _
          CLng(EAModuleID.Text) & " And " & _
          "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And " & _
          "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & CLng(AssociationDBID.Text), _
          1, _
          "AssociationID Asc", _
          Session("LoginType"), _
          Session("LoginID"), Session.SessionID)
          If Not objRS.EOF() = True Then
            objRS.Close()
            lookupBizObject = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
          End If
          objRS.Close()
          lookupBizObject = Nothing
          strwhere(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
          strwhere(11) = "LastModifiedDate = '" & dtmCreateDate & "'"

          bizObject = CreateObject("EasyAccess.biz")
          ' EAUpdate receives the row ID twice, once as text and once as a WHERE clause on
          ' AssociationID, together with the same field list used for inserts.
          associationID = bizObject.EAUpdate( _
              AssociationDBID.Text, _
              "Association", _
              "AssociationID = " & CLng(AssociationDBID.Text), _
              Session("LoginID"), strwhere, Session("LoginType"), _
              Session("LoginID"), Session.SessionID)
          bizObject = Nothing

        End If

        AssociationDBID.Text = associationID

        ' Clearing these keys drops the selected association, its highlights and the search
        ' criteria, so the redirected page starts without a selection.
        Session.Remove("KnownErrorHighlightedModuleAssociationID")
        Session.Remove("KnownErrorAssociationSearchCriteria")
        Session.Remove("HighlightedKnownErrorAssociationID")
        Session.Remove("RecordLockKnownErrorAssociationID")
        Session.Remove("KnownErrorAssociationSearchCriteria")

        ' The saved-criteria dropdown is only reset when it has items, because SelectedItem would
        ' be Nothing on an empty list.
        If PreSavedCriteria.Items.Count > 0 Then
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
        ' Returns the delete button to its idle state and disables the Yes/No confirmation, the
        ' same state that No_Click sets.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The redirect reloads the page so the form is rebuilt from scratch; the thread abort it
        ' raises is ignored by ErrHandler.
        Response.Redirect("KnownErrorAssociations.aspx")

      End If

    End If

    Exit Sub

ErrHandler:
    ' The error text has its double quotes doubled and its line breaks turned into spaces so it
    ' fits inside a one-line VBScript string literal.
    If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

  End Sub

End Class
