#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region " Code Behind "

#Region " Declarations "

#End Region

#End Region

#Region " Subs "

    ''' <summary>
    ''' Creates or updates an Association row that links the locked change
    ''' (Session("RecordLockChangeID")) to another module's item. It validates the form, refuses
    ''' self-links and duplicates, and saves through the business COM object. It then resets the
    ''' form and redirects to reload the page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddAssociation.Click
        ' When tracing is off, errors jump to NextStep, where a generic save-failed message is
        ' shown instead of the error text.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo NextStep
        End If

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Each slot holds one "Column = value" SQL assignment passed to EASave or EAUpdate; slots
        ' 10 and 11 get different columns for insert and update.
        Dim ParametersArray(255) 'Array to hold Parameter values for EA Objects.

        'Variables to hold Retrieve, Save, or Update Values
        Dim SaveResult
        Dim SaveAssociationObject
        Dim RetrieveObject
        Dim RetrieveResultsSet As New ADODB.Recordset 'Results Set holder for non binary output values from retrieve.
        Dim ChangeDate As String 'Holds a new Change Date in case one is needed for Add or Update.

        'Check for Required fields. If none go ahead with the retrieve, save, and update code.
        If AssociatedEAModule.SelectedItem.Text = "" Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an EAModule to Associate with this Change.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If
        If Trim(AssociatedID.Text) = "" Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated ChangeID") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        ' EAModuleID, and AssociationDBID when it is not blank, are placed into SQL without
        ' quotes, so both must parse as whole numbers. For example, "15" passes while "15a" or
        ' "1.5" is stopped here.
        If EAModuleID.Text = "" Or Not IsWholeNumber(EAModuleID.Text) Or (Trim(AssociationDBID.Text) <> "" And Not IsWholeNumber(AssociationDBID.Text)) Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated EAModule ID. Us the Search function to select an Item.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        ' Without a locked change there is no parent ID to write into EAModuleID, so saving is
        ' refused.
        If Session.Item("RecordLockChangeID") Is Nothing Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating a Change in order to create Associations") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Association Type. Use the Search function to select an Item.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        If (Trim(Status.SelectedItem.Text) = "") Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            ' The selected association type supplies both columns: its Value goes to
            ' PrimaryAssociationType and its Text to SecondaryAssociationType.
            ParametersArray(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            ParametersArray(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            ParametersArray(0) = "PrimaryAssociationType = ''"
            ParametersArray(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now()
        ' Timestamp as year-month-day hour:minute:second without zero padding, used for CreateDate
        ' on insert or LastModifiedDate on update.
        ChangeDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        ParametersArray(2) = "EAModuleID = " & Session.Item("RecordLockChangeID")
        ParametersArray(3) = "EAModule = 'Change'"
        ' Descriptions are cut to 50 characters before quotes are doubled, so a 50-character text
        ' with one apostrophe yields a 51-character literal.
        ParametersArray(4) = "SecondaryDescription = '" & (Replace(Left(AssociatedDescription.Text, 50), "'", "''")) & "'"
        ParametersArray(5) = "AssociatedEAModuleID = " & (EAModuleID.Text)
        ParametersArray(6) = "AssociatedEAModule = '" & (Replace(AssociatedEAModule.SelectedItem.Text, "'", "''")) & "'"
        ParametersArray(7) = "PrimaryDescription = '" & (Replace(Left(PrimaryDescription.Text, 50), "'", "''")) & "'"
        ParametersArray(8) = "Status = '" & (Replace(Status.SelectedItem.Text, "'", "''")) & "'"
        ParametersArray(9) = "Description = '" & (Replace(Description.Text, "'", "''")) & "'"

        'Make sure we are not linking the change record to it self.
        If AssociatedEAModule.SelectedItem.Text = "Change" And EAModuleID.Text = Session.Item("RecordLockChangeID") Then

            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You cannot Associate a Change to itself. Please select another item to Associate.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
            Exit Sub

        End If

        ' A blank AssociationDBID means a new association; otherwise the existing row with that ID
        ' is updated.
        If Trim(AssociationDBID.Text) = "" Then

            '************ Check for Duplicates ****************
            RetrieveObject = CreateObject("EasyAccess.biz")
            ' A duplicate is a row that matches every key column: both types, parent module and
            ' ID, associated module and ID, and status. One such row is enough to refuse, so the
            ' query asks for at most one.
            RetrieveResultsSet = RetrieveObject.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Change' And EAModuleID = " & Session.Item("RecordLockChangeID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not RetrieveResultsSet.EOF Then
                RetrieveResultsSet.Close()
                RetrieveObject = Nothing
                ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")
                Exit Sub
            Else
                RetrieveResultsSet.Close()
                RetrieveObject = Nothing
                ' New rows record the submitter and the creation time in slots 10 and 11.
                ParametersArray(10) = "Submitter = '" & Replace((Session.Item("LoginID")), "'", "''") & "'"
                ParametersArray(11) = "CreateDate = '" & ChangeDate & "'"
                SaveAssociationObject = CreateObject("EasyAccess.biz")
                SaveResult = SaveAssociationObject.EASave("Association", "AssociationID", ParametersArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                SaveAssociationObject = Nothing
            End If

        Else
            '************ Check for Duplicates ****************
            RetrieveObject = CreateObject("EasyAccess.biz")
            ' Runs the same duplicate test but excludes the row being edited by its AssociationID,
            ' so saving it unchanged does not count as a duplicate of itself.
            RetrieveResultsSet = RetrieveObject.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Change' And EAModuleID = " & Session.Item("RecordLockChangeID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not RetrieveResultsSet.EOF Then
                RetrieveResultsSet.Close()
                RetrieveObject = Nothing

                ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>")

                Exit Sub
            Else
                RetrieveResultsSet.Close()
                RetrieveObject = Nothing

                ' Updates reuse slots 10 and 11 for the last-modified user and time instead of the
                ' creation fields.
                ParametersArray(10) = "LastModifiedBy = '" & Replace((Session.Item("LoginID")), "'", "''") & "'"
                ParametersArray(11) = "LastModifiedDate = '" & ChangeDate & "'"
                SaveAssociationObject = CreateObject("EasyAccess.biz")
                SaveResult = SaveAssociationObject.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session.Item("LoginID"), ParametersArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                SaveAssociationObject = Nothing

            End If

        End If

        AssociationDBID.Text = SaveResult

        ' Drops session entries tied to the previously highlighted association and to the
        ' association search criteria.
        Session.Remove("ChangeHighlightedModuleAssociationID")
        Session.Remove("ChangeAssociationSearchCriteria")
        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("RecordLockChangeAssociationID")
        Session.Remove("ChangeAssociationSearchCriteria")

        ' Guarded by the item count because an empty list has no SelectedItem whose text and value
        ' could be blanked.
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If

        ' Resetting these lists to index 0 assumes each still holds at least one item, which the
        ' validation above already relied on.
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0

        ' Clears the inputs so the page is ready for another association.
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        ' Re-enables the delete button and disables the Yes/No confirmation pair.
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The redirect reloads the page; its ThreadAbortException is filtered out by the handler
        ' below.
        Response.Redirect("ChangeAssociations.aspx")

NextStep:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & "The Association could not be saved. Please try again." & " "", vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>")
        End If

    End Sub

    ''' <summary>
    ''' Accepts optional surrounding whitespace and a leading sign under the invariant culture: " 12
    ''' " and "-3" pass, while "1.5", "1,000" and values beyond Long's range fail.
    ''' </summary>
    Private Shared Function IsWholeNumber(ByVal value As String) As Boolean
        Dim parsed As Long
        Return Long.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, parsed)
    End Function

#End Region

End Class
