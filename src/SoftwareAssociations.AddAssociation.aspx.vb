Imports System.Web.UI.WebControls
Partial Class SoftwareAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Creates a new association from this software to the chosen record, or updates the one named
    ''' in AssociationDBID. It first validates the form and rejects duplicates. On success it clears
    ''' the form and the Session selection keys and reloads the page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

        'CODE TO TRAP ERRORS
        If Session("Tracing") = "False" Then
            ' With Tracing set to "False", errors jump to TRAP_ERR and are only logged; otherwise
            ' they propagate.
            On Error GoTo TRAP_ERR
        End If

        ' With no LoggedIn value the user is sent to the login page flagged as a session timeout;
        ' this Redirect overload ends the request.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'DECLARE VARIABLES
        Dim oData As Object
        ' Each used slot holds one "Field = value" assignment for EASave or EAUpdate. Only indexes
        ' 0 to 11 are filled, and the rest stay Nothing.
        Dim sKeys(255) As Object
        Dim oRecordSet As New ADODB.Recordset
        Dim sCurrentDate As String
        Dim nNewAssociationID As Object

        ' Checks run in a fixed order and stop at the first failure. Each shows a localized
        ' VBScript MsgBox through ErrorMessage and saves nothing.
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Module to Associate with this Software.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated SoftwareID.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' EAModuleID is spliced into the queries below without quotes, so a blank or non-numeric
        ' value is refused here.
        If EAModuleID.Text = "" OrElse Not IsNumeric(EAModuleID.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' RecordLockSoftwareID identifies the software being edited; every key and query below
        ' uses it as EAModuleID.
        If Session("RecordLockSoftwareID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must be updating a Software in order to create Associations.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Association type. Use the Search function to select an Item.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Status of the Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        '******** SET AssociationField DETAILS *************
        If Not IsNothing(AssociationType.SelectedItem) Then
            ' The association type list carries the primary type in its Value and the secondary
            ' type in its Text, so one selection fills both fields.
            sKeys(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            sKeys(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            sKeys(0) = "PrimaryAssociationType = ''"
            sKeys(1) = "SecondaryAssociationType = ''"

        End If

        Dim dtNow As Date = Now
        ' Date parts are joined without zero padding, e.g. minute 7 and second 3 give ...:7:3. On
        ' update, this string becomes LastModifiedDate.
        sCurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)

        sKeys(2) = "EAModuleID = " & Session("RecordLockSoftwareID")
        sKeys(3) = "EAModule = 'Software'"
        ' Truncating to 50 characters before doubling quotes keeps the stored value at most 50
        ' long and never splits an escaped pair.
        sKeys(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        sKeys(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        sKeys(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        sKeys(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        sKeys(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        sKeys(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"


        ' The typed EAModuleID is compared with the software ID held in Session, so a Software
        ' link to the same ID is refused.
        If AssociatedEAModule.SelectedItem.Text = "Software" And EAModuleID.Text = Session("RecordLockSoftwareID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You cannot Associate this Software to itself. Please select another item to Associate.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank AssociationDBID means a new association; a value means the form is editing that
        ' existing row.
        If Trim(AssociationDBID.Text) = "" Then
            'CHECK FOR DUPLICATE 
            oData = CreateObject("EasyAccess.biz")
            ' A duplicate must match on both types, both module/ID pairs and Status; descriptions
            ' are ignored, and finding one row is enough to decide.
            oRecordSet = oData.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Software' And EAModuleID = " & Session("RecordLockSoftwareID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRecordSet.EOF Then
                oRecordSet.Close()
                oData = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            oRecordSet.Close()
            oData = Nothing
            ' Only new rows get Submitter and CreateDate; updates put LastModifiedBy and
            ' LastModifiedDate in the same slots 10 and 11.
            sKeys(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            sCurrentDate = ""
            ' The string is rebuilt from the same dtNow, so it equals the value built above.
            sCurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)
            sKeys(11) = "CreateDate = '" & Trim(sCurrentDate) & "'"
            oData = CreateObject("EasyAccess.biz")
            ' EASave returns the new association ID, which is briefly written to AssociationDBID
            ' before the form is cleared.
            nNewAssociationID = oData.EASave("Association", "AssociationID", sKeys, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oData = Nothing

        Else
            ' A non-numeric ID would go into the queries unquoted, so the method returns silently
            ' instead.
            If Not IsNumeric(AssociationDBID.Text) Then
                Exit Sub
            End If
            'CHECK FOR DUPLICATE 
            oData = CreateObject("EasyAccess.biz")
            ' This is the same duplicate test but excludes the row being edited, so saving that
            ' row unchanged is not reported as a clash.
            oRecordSet = oData.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Software' And EAModuleID = " & Session("RecordLockSoftwareID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRecordSet.EOF Then
                oRecordSet.Close()
                oData = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            oRecordSet.Close()
            oData = Nothing
            sKeys(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            sKeys(11) = "LastModifiedDate = '" & sCurrentDate & "'"
            oData = CreateObject("EasyAccess.biz")
            nNewAssociationID = oData.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), sKeys, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oData = Nothing
        End If

        'CLEAR FIELDS
        AssociationDBID.Text = nNewAssociationID
        ' These removals drop the row selection and lock ID that DataGrid1_Click stores, plus the
        ' association search criteria.
        Session.Remove("SoftwareHighlightedModuleAssociationID")
        Session.Remove("SoftwareAssociationSearchCriteria")
        Session.Remove("HighlightedSoftwareAssociationID")
        Session.Remove("RecordLockSoftwareAssociationID")
        Session.Remove("SoftwareAssociationSearchCriteria")
        ' The first saved-criteria entry is selected and its text and value are blanked, so that
        ' entry itself is changed, not just the selection.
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
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' Redirect with False does not end the request. CompleteRequest makes ASP.NET skip the
        ' later pipeline events, and Exit Sub stops the method before TRAP_ERR.
        Response.Redirect("SoftwareAssociations.aspx", False)
        Context.ApplicationInstance.CompleteRequest()

        Exit Sub
TRAP_ERR:
        ' Errors are only logged, with a fixed prefix; the user sees no message, and nothing is
        ' cleared or redirected.
        WriteToErrorLogDB("Biz.aspx : " & Err.Description)
        Exit Sub
    End Sub

End Class
