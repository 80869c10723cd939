Imports System.Web.UI.WebControls
Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the association form and builds SearchCriteria as SQL "Column = value" fragments.
    ''' It rejects duplicates and either inserts a new Association row or updates one owned by the
    ''' current requisition. It then clears the cached association state and form, and reloads the
    ''' page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click
        If Session("Tracing") = "False" Then
            ' Only when Tracing is "False" are errors caught and shown; otherwise they escape
            ' unhandled.
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            ' The redirect aborts the request, so no validation runs for an expired session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim SearchCriteria(255) As Object
        Dim AssociationID As Object
        Dim SaveBO As Object
        Dim InputBO As Object
        Dim InputRS As New ADODB.Recordset
        Dim CurrentDateTime As String
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please Select an EAModule to Associate with this Requisition.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated RequisitionID.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The ID is later concatenated into SQL without quotes, so it must be numeric.
        If EAModuleID.Text = "" OrElse Not IsNumeric(EAModuleID.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The association's owner is the requisition held in the session; without it there is no
        ' EAModuleID to write.
        If Session.Item("RecordLockRequisitionID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating an Requisition in order to create Associations.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Association Type. Use the Search function to select an Item.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If IsNothing(AssociationType.SelectedItem) = False Then
            ' One list item carries both types: its Value becomes PrimaryAssociationType and its
            ' Text SecondaryAssociationType.
            SearchCriteria(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            SearchCriteria(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            SearchCriteria(0) = "PrimaryAssociationType = ''"
            SearchCriteria(1) = "SecondaryAssociationType = ''"
        End If
        Dim dtNow As Date = Now
        ' Unpadded timestamp, for example 9 seconds is written ":9"; it is used as CreateDate on
        ' insert or LastModifiedDate on update.
        CurrentDateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        SearchCriteria(2) = "EAModuleID = " & Session.Item("RecordLockRequisitionID")
        SearchCriteria(3) = "EAModule = 'Requisition'"
        ' Truncation to 50 characters happens before apostrophes are doubled, so a stored value of
        ' at most 50 characters may be longer in the SQL text.
        SearchCriteria(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        SearchCriteria(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        SearchCriteria(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        SearchCriteria(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        SearchCriteria(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        SearchCriteria(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        ' Blocks linking a requisition to itself; it matches only when the module is Requisition
        ' and the typed ID equals the session's requisition ID.
        If AssociatedEAModule.SelectedItem.Text = "Requisition" And EAModuleID.Text = Session.Item("RecordLockRequisitionID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You cannot Associate an Requisition to itself. Please select another Item to Associate.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' A blank AssociationDBID means a new association.
        If Trim(AssociationDBID.Text) = "" Then
            InputBO = CreateObject("EasyAccess.biz")
            ' Duplicate means the same type pair, owner requisition, target module and ID, and
            ' status; descriptions are not compared. One row is enough to decide.
            InputRS = InputBO.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Requisition'" & " And EAModuleID = " & Session.Item("RecordLockRequisitionID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'" & " ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The recordset is closed before leaving, so the early exit does not leave it open.
            If Not InputRS.EOF Then
                InputRS.Close()
                InputBO = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            InputRS.Close()
            InputBO = Nothing
            ' Slots 10 and 11 hold creation fields on insert and LastModified fields on update.
            SearchCriteria(10) = "Submitter = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            SearchCriteria(11) = "CreateDate = '" & CurrentDateTime & "'"
            SaveBO = CreateObject("EasyAccess.biz")
            AssociationID = SaveBO.EASave("Association", "AssociationID", SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            SaveBO = Nothing
        Else
            ' The ID is concatenated unquoted into the lookups below, so non-numeric text ends the
            ' save with no message.
            If Not IsNumeric(AssociationDBID.Text) Then
                Exit Sub
            End If
            InputBO = CreateObject("EasyAccess.biz")
            ' Confirms the association belongs to this requisition; when it does not, the method
            ' exits without saving or showing a message.
            InputRS = InputBO.EAGet("Association", "AssociationID", "AssociationID = " & AssociationDBID.Text & " And EAModule = 'Requisition'" & " And EAModuleID = " & Session.Item("RecordLockRequisitionID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InputRS.EOF Then
                InputRS.Close()
                InputBO = Nothing
                Exit Sub
            End If
            InputRS.Close()
            InputBO = Nothing
            InputBO = CreateObject("EasyAccess.biz")
            ' Same duplicate test as for inserts but excluding this record, so re-saving unchanged
            ' values passes.
            InputRS = InputBO.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Requisition'" & " And EAModuleID = " & Session.Item("RecordLockRequisitionID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "')" & " And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not InputRS.EOF Then
                InputRS.Close()
                InputBO = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            InputRS.Close()
            InputBO = Nothing
            SearchCriteria(10) = "LastModifiedBy = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            SearchCriteria(11) = "LastModifiedDate = '" & CurrentDateTime & "'"
            SaveBO = CreateObject("EasyAccess.biz")
            ' EAUpdate gets the ID, the table, the WHERE clause for that single row, the login
            ' name and the fragments.
            AssociationID = SaveBO.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session.Item("LoginID"), SearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            SaveBO = Nothing
        End If
        AssociationDBID.Text = AssociationID
        ' Cached search criteria, highlights and the locked association are dropped so the
        ' reloaded list starts without a stale selection.
        Session.Remove("RequisitionHighlightedModuleAssociationID")
        Session.Remove("RequisitionAssociationSearchCriteria")
        Session.Remove("HighlightedRequisitionAssociationID")
        Session.Remove("RecordLockRequisitionAssociationID")
        Session.Remove("RequisitionAssociationSearchCriteria")
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            ' This changes the first list item itself, giving it empty text and value.
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        ' The form is reset to its first items and empty fields before the redirect reloads the
        ' page.
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' Redirect raises a ThreadAbortException; Exit Sub keeps a normal run from falling into
        ' the handler.
        Response.Redirect("RequisitionAssociations.aspx")
        Exit Sub
ErrorHandler:
        ' The abort raised by Redirect is ignored; for real errors quotes become apostrophes and
        ' CR and LF each become a space, keeping the VBScript string intact.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
    End Sub

End Class
