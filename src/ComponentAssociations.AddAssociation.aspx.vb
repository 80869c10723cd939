Imports System.Data.OleDb
Imports ADODB

Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Inserts a new association for the locked component, or updates the one whose ID is in
    ''' AssociationDBID. It checks the inputs, rejects self-links and duplicates, writes the row
    ''' through the EasyAccess.biz COM object and then reloads the page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click
        ' Errors jump to the empty ErrorHandler only when Tracing is exactly "False". Any other
        ' value lets them surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Redirect ends the request, so a timed-out session never reaches the checks below.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=" & "True")

        ' Each used slot holds one "Column = value" assignment that EASave or EAUpdate receives.
        ' Slots 0 to 9 are shared by insert and update, and 10 and 11 depend on the branch.
        Dim EABody(0 To 255) As Object
        Dim EAReturnValues As Object
        Dim Rs2 As New ADODB.Recordset
        Dim EASmartGet As Object
        Dim EASmartSave As Object
        Dim CreateDate As String
        Dim ValidID As Long

        ' The checks run in this order. The first one that fails shows its localized message box
        ' and leaves without saving anything.
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " Please select an EAModule to Associate with this Component.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " Please enter the Associated ComponentID.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf EAModuleID.Text = "" OrElse Not Long.TryParse(EAModuleID.Text, ValidID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Seach function to select an Item.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Session("RecordLockComponentID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " You must be updating a Component in order to create Associations.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " Please select the Association Type. Use the Search function to select an item.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " Please select the Status of the Association.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'EAInsert Or Update Action
        If IsNothing(AssociationType.SelectedItem) = False Then
            ' The selected item's value becomes the primary type and its display text becomes the
            ' secondary type. Both have their quotes doubled.
            EABody(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            EABody(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            EABody(0) = "PrimaryAssociationType = ''"
            EABody(1) = "SecondaryAssociationType = ''"
        End If
        Dim dtNow As Date = Now()
        ' The parts are not zero-padded, so five minutes past the hour gives ":5". The same dtNow
        ' is used for the insert's CreateDate and the update's LastModifiedDate.
        CreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        ' The locked component is always the owning side, with EAModule fixed to 'Component'.
        EABody(2) = "EAModuleID = " & Session("RecordLockComponentID")
        EABody(3) = "EAModule = 'Component'"
        ' Left truncates before the quotes are doubled, so the stored text is at most 50
        ' characters even if the SQL literal is longer.
        EABody(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        EABody(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        EABody(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        EABody(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        EABody(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        EABody(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        ' This check runs before any database call. It blocks only when the target module is
        ' Component and its ID equals the locked component's ID.
        If AssociatedEAModule.SelectedItem.Text = "Component" And EAModuleID.Text = Session("RecordLockComponentID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " You cannot Associate a Component to itself. Please select another item to Associate.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty AssociationDBID means an insert. Any other text means an update of that
        ' association.
        If Trim(AssociationDBID.Text) = "" Then
            EASmartGet = CreateObject("EasyAccess.biz")
            ' The filter matches on the type pair, owner, target module and ID, and status, and
            ' fetches at most one row. The descriptions are not compared, so an association that
            ' differs only in its descriptions still counts as a duplicate.
            Rs2 = EASmartGet.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") _
                & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") _
                & "' And EAModule = 'Component' And EAModuleID = " & Session("RecordLockComponentID") _
                & " And AssociatedEAModuleID = " & EAModuleID.Text _
                & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") _
                & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") _
                & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Rs2.EOF = False Then
                Rs2.Close()
                EASmartGet = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Rs2.Close()
            EASmartGet = Nothing
            ' Submitter and CreateDate are written only on insert. An update fills the same two
            ' slots with LastModifiedBy and LastModifiedDate instead.
            EABody(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            CreateDate = ""
            ' dtNow has not changed, so this gives the same text as at the top of the sub.
            CreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            EABody(11) = "CreateDate = '" & Trim(CreateDate) & "'"
            EASmartSave = CreateObject("EasyAccess.biz")
            ' EASave receives the table, its key column and the assignment array. Its return value
            ' is kept in EAReturnValues.
            EAReturnValues = EASmartSave.EASave("Association", "AssociationID", EABody, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASmartSave = Nothing
        Else
            ' A non-numeric ID leaves without a message. The ID is joined unquoted into the filter
            ' and the update's where clause below.
            If Not Long.TryParse(AssociationDBID.Text, ValidID) Then Exit Sub
            EASmartGet = CreateObject("EasyAccess.biz")
            ' The parentheses group the matching conditions before "Not AssociationID = ..."
            ' excludes the row being edited. This way, saving an association with its own
            ' unchanged values does not flag it as a duplicate of itself.
            Rs2 = EASmartGet.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") _
                & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") _
                & "' And EAModule = 'Component' And EAModuleID = " & Session("RecordLockComponentID") _
                & " And AssociatedEAModuleID = " & EAModuleID.Text _
                & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") _
                & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") _
                & "') And Not AssociationID = " & AssociationDBID.Text _
                , 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Rs2.EOF = False Then
                Rs2.Close()
                EASmartGet = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") _
                & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Rs2.Close()
            EASmartGet = Nothing
            EABody(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            EABody(11) = "LastModifiedDate = '" & CreateDate & "'"
            EASmartSave = CreateObject("EasyAccess.biz")
            ' The where clause targets exactly one association by its ID. The login ID is passed
            ' both as its own argument and among the session arguments.
            EAReturnValues = EASmartSave.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " _
                & AssociationDBID.Text, Session("LoginID"), EABody, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASmartSave = Nothing
        End If

        AssociationDBID.Text = EAReturnValues
        ' The highlight, search and lock keys are dropped so the reloaded grids start without a
        ' selection or a filter.
        Session.Remove("ComponentHighlightedModuleAssociationID")
        Session.Remove("ComponentAssociationSearchCriteria")
        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("RecordLockComponentAssociationID")
        Session.Remove("ComponentAssociationSearchCriteria")
        ' The count guard is needed because setting SelectedIndex to 0 on an empty list raises an
        ' error. The first entry's text and value are blanked.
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
        ' This restores the Delete button's label and enables it. The Yes and No confirmation
        ' buttons are disabled.
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The redirect reloads the page so the grids rebind and show the saved association. It
        ' also ends this request.
        Response.Redirect("ComponentAssociations.aspx")
' The handler is empty, so an error trapped here ends the sub with no message and no redirect.
ErrorHandler:

    End Sub

End Class
