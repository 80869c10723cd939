Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the association form, rejects a duplicate, then adds a new Association row or
    ''' updates the one whose ID is in AssociationDBID. After that it clears the form and its
    ''' session keys and reloads the page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

        ' When the session's tracing value is the text "False", any error jumps to ErrorLabel at
        ' the end of the sub and skips the remaining steps. Otherwise errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorLabel

        ' Response.Redirect ends the request, so nothing below runs for a user who is not logged
        ' in.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If 'Validate that the User has Logged In, otherwise redirect to the Login page.

        Dim EADataObject As Object
        Dim EAException As Object
        Dim AssociationRecordset As New ADODB.Recordset
        ' Only slots 0 to 11 are filled. Each slot holds a "Column = value" text that EASave or
        ' EAUpdate receives whole.
        Dim Parameters(255) As Object
        Dim Results As Object
        Dim CurrentDate As String
        Dim NumericID As Long

        ' Each failed check shows its message through a VBScript MsgBox placed in ErrorMessage and
        ' exits before any database call. The message text is looked up in Application state under
        ' the language code, a space and the English phrase.
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please Select an EAModule to Associate with this PurchaseOrder.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Associated PurchaseOrderID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' EAModuleID must parse as a Long because it is joined unquoted into both the duplicate
        ' criteria and parameter 5. NumericID only serves the test, and its value is not used
        ' afterwards.
        If EAModuleID.Text = "" OrElse Not Long.TryParse(EAModuleID.Text, NumericID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' This key holds the ID of the purchase order being edited. It becomes EAModuleID on the
        ' saved row.
        If Session("RecordLockPurchaseOrderID") Is Nothing = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be updating a PurchaseOrder in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Association Type. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The list item's Value becomes the primary type and its Text the secondary type. Single
        ' quotes are doubled to stay inside the SQL literals, so O'Neil becomes O''Neil.
        If IsNothing(AssociationType.SelectedItem) = False Then
            Parameters(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            Parameters(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            Parameters(0) = "PrimaryAssociationType = ''"
            Parameters(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now()
        ' The parts are not zero-padded. Month 3, day 5 at 9:07:03 gives "-3-5 9:7:3" after the
        ' year.
        CurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        Parameters(2) = "EAModuleID = " & Session("RecordLockPurchaseOrderID")
        Parameters(3) = "EAModule = " & "'PurchaseOrder'"
        ' The text is cut to 50 characters before quotes are doubled, so the escaped string can be
        ' longer than 50.
        Parameters(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        Parameters(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        Parameters(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        Parameters(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        Parameters(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Parameters(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"


        ' This compares the entered ID with the session value as text, so the check passes only
        ' when the module is PurchaseOrder and the two IDs are written the same way.
        If AssociatedEAModule.SelectedItem.Text = "PurchaseOrder" _
            And EAModuleID.Text = Session("RecordLockPurchaseOrderID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You cannot Associate a PurchaseOrder to itself. Please select another Item to Associate.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank AssociationDBID means add, and a numeric one means update that row. Any other
        ' text exits without a message.
        If Trim(AssociationDBID.Text) <> "" AndAlso Not Long.TryParse(AssociationDBID.Text, NumericID) Then
            Exit Sub
        End If

        ' The add path first looks for a row with the same types, both modules, both IDs and
        ' status. It asks for at most one row because only existence matters.
        If Trim(AssociationDBID.Text) = "" Then
            EADataObject = CreateObject("EasyAccess.biz")
            AssociationRecordset = EADataObject.EAGet("Association", _
                                "AssociationID", _
                                "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & _
                                " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & _
                                " And EAModule = 'PurchaseOrder' And EAModuleID = " & Session("RecordLockPurchaseOrderID") & _
                                " And AssociatedEAModuleID = " & EAModuleID.Text & _
                                " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & _
                                " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", _
                                1, "AssociationID Asc", _
                                Session("LoginType"), _
                                Session("LoginID"), Session.SessionID)
            ' EOF being False means a matching row exists. The recordset is closed before exiting
            ' so it is not left open.
            If AssociationRecordset.EOF = False Then
                AssociationRecordset.Close()
                EADataObject = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            AssociationRecordset.Close()
            EADataObject = Nothing

            ' Slots 10 and 11 differ by path: an add records the submitter and creation date, an
            ' update records who modified the row and when.
            Parameters(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Parameters(11) = "CreateDate = '" & CurrentDate & "'"
            EAException = CreateObject("EasyAccess.biz")
            ' Whatever EASave returns is stored in Results and copied into AssociationDBID below.
            Results = EAException.EASave("Association", "AssociationID", Parameters, _
                                Session("LoginType"), _
                                Session("LoginID"), Session.SessionID)
            EAException = Nothing
        Else
            ' The update path runs the same duplicate test but excludes the row being edited.
            ' Without that, saving a row unchanged would match itself and be refused.
            EADataObject = CreateObject("EasyAccess.biz")
            AssociationRecordset = EADataObject.EAGet("Association", _
                                "AssociationID", _
                                "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & _
                                " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & _
                                " And EAModule = 'PurchaseOrder' And EAModuleID = " & Session("RecordLockPurchaseOrderID") & _
                                " And AssociatedEAModuleID = " & EAModuleID.Text & _
                                " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & _
                                " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') " & _
                                "And Not AssociationID = " & AssociationDBID.Text, _
                                1, "AssociationID Asc", _
                                Session("LoginType"), _
                                Session("LoginID"), Session.SessionID)
            If AssociationRecordset.EOF = False Then
                AssociationRecordset.Close()
                EADataObject = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            AssociationRecordset.Close()
            EADataObject = Nothing

            Parameters(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Parameters(11) = "LastModifiedDate = '" & CurrentDate & "'"
            EAException = CreateObject("EasyAccess.biz")
            ' The row to change is given both by its ID and by the "AssociationID =" criteria,
            ' together with the same parameter slots.
            Results = EAException.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, _
                                Session("LoginID"), _
                                Parameters, Session("LoginType"), _
                                Session("LoginID"), Session.SessionID)
            EAException = Nothing
        End If
        ' AssociationDBID receives the save result here but is blanked again further down before
        ' the page reloads.
        AssociationDBID.Text = Results


        ' Clearing these keys makes the reloaded page start with no highlighted or locked
        ' association and no remembered association search.
        Session.Remove("PurchaseOrderHighlightedModuleAssociationID")
        Session.Remove("PurchaseOrderAssociationSearchCriteria")
        Session.Remove("HighlightedPurchaseOrderAssociationID")
        Session.Remove("RecordLockPurchaseOrderAssociationID")
        Session.Remove("PurchaseOrderAssociationSearchCriteria")
        ' The count guard keeps SelectedIndex 0 valid. Blanking the first item's text and value
        ' leaves no saved search shown.
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If
        ' Setting index 0 on these lists assumes each has at least one item.
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""

        ' Restores the delete button caption and turns off the Yes/No confirmation, returning the
        ' controls to their normal state.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' Redirecting to the same page loads it fresh. The redirect ends the request, so
        ' ErrorLabel is reached only through an error.
        Response.Redirect("PurchaseOrderAssociations.aspx")
ErrorLabel:
    End Sub

End Class
