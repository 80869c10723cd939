' Handles the Add Association button on the project associations page by checking the session, the
' user's permission and the form, then inserting a new Association row or updating an existing one
' through the EasyAccess.biz object. The handler collects "Column = value" SQL fragments in an
' array and queries for an identical row before any save. An empty AssociationDBID box means
' insert; otherwise the box holds the ID of the row being edited. Each failed check writes a
' VBScript MsgBox script into ErrorMessage and exits. A successful save clears the form and the
' association session keys, then redirects back to this page.
Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' The checks run in a fixed order and the first one that fails ends the handler, so only one
    ''' message shows per click.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

        ' Errors jump to modErr only when Session("Tracing") is exactly "False"; at modErr the Sub
        ' ends with no message.
        If Session("Tracing") = "False" Then
            On Error GoTo modErr
        End If


        If Session("LoggedIn") Is Nothing Then
            ' The redirect ends the response, so an expired session never reaches the saving code.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim arrFields(255)
        Dim rsTemp As New ADODB.Recordset
        Dim dtToday As String
        Dim objEasyAccess
        Dim rc
        Dim lngID As Long


        ' The login ID has its apostrophes doubled, the same quoting used for every string value
        ' below.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") = False Then
            ' Messages are looked up in Application under the session language, a space and the
            ' English text; language "EN" gives the key "EN You do not have permissions to Modify
            ' a Project.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an EAModule to Associate with this Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Associated ProjectID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' TryParse only validates here. The SQL below uses EAModuleID.Text itself without quotes,
        ' so an entry of 42 becomes "AssociatedEAModuleID = 42".
        If EAModuleID.Text = "" OrElse Not Long.TryParse(EAModuleID.Text, lngID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' RecordLockProjectID is the project being edited. It is written unquoted as EAModuleID
        ' and used in every duplicate query.
        If Session("RecordLockProjectID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be updating a Project in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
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


        ' One list choice fills two columns: its value goes to PrimaryAssociationType and its text
        ' to SecondaryAssociationType.
        If Not IsNothing(AssociationType.SelectedItem) Then
            arrFields(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            arrFields(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" 'BO-234
        Else
            arrFields(0) = "PrimaryAssociationType = ''"
            arrFields(1) = "SecondaryAssociationType = ''" 'BO-234
        End If


        ' Slots 0 to 9 are the same for insert and update. Slots 10 and 11 are filled later with
        ' audit columns that differ between the two.
        arrFields(2) = "EAModuleID = " & Session("RecordLockProjectID")
        arrFields(3) = "EAModule = 'Project'"
        ' The text is cut to 50 characters before its apostrophes are doubled, so no doubled quote is split.
        arrFields(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"

        arrFields(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        arrFields(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        ' This takes the same 50-character cut as the secondary description.
        arrFields(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"

        arrFields(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        ' Description is not cut to a length.
        arrFields(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"


        ' A link is refused as self-association only when the associated module is "Project" and
        ' the entered ID equals the locked project ID.
        If (AssociatedEAModule.SelectedItem.Text = "Project") And (EAModuleID.Text = Session("RecordLockProjectID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You cannot Associate a Project to itself. Please select another Item to Associate.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociationDBID.Text) = "" Then
            'Check for duplicates
            objEasyAccess = CreateObject("EasyAccess.biz")

            ' The query matches every saved column except the three descriptions, so a row that
            ' differs only in a description counts as a duplicate.
            rsTemp = objEasyAccess.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Project' And EAModuleID = " & Session("RecordLockProjectID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsTemp.EOF Then
                rsTemp.Close()
                objEasyAccess = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' The lookup object is released, and a new EasyAccess object is created for the save.
            rsTemp.Close()
            objEasyAccess = Nothing


            ' Get information for audit columns
            arrFields(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Dim dtNow As Date = Now
            ' Parts are not zero-padded: month 3, day 5 and time 9:07:03 give "-3-5 9:7:3" after
            ' the year.
            dtToday = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Day(dtNow)) + " " + CStr(Hour(dtNow)) + ":" + CStr(Minute(dtNow)) + ":" + CStr(Second(dtNow))
            arrFields(11) = "CreateDate = '" & dtToday & "'"


            objEasyAccess = CreateObject("EasyAccess.biz")
            ' rc takes EASave's result, which is later written into AssociationDBID.
            rc = objEasyAccess.EASave("Association", "AssociationID", arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objEasyAccess = Nothing

        Else
            ' We are updating
            If Not Long.TryParse(AssociationDBID.Text, lngID) Then
                ' A non-numeric ID ends the handler with no save and no message, before the text
                ' can reach the SQL below.
                Exit Sub
            End If

            objEasyAccess = CreateObject("EasyAccess.biz")

            ' This is the insert check with the edited row excluded, so saving a row unchanged
            ' does not match itself.
            rsTemp = objEasyAccess.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Project' And EAModuleID = " & Session("RecordLockProjectID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'" & " And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsTemp.EOF Then
                rsTemp.Close()
                objEasyAccess = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            rsTemp.Close()
            objEasyAccess = Nothing


            ' Get information for audit columns
            arrFields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Dim dtNow As Date = Now
            dtToday = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Day(dtNow)) + " " + CStr(Hour(dtNow)) + ":" + CStr(Minute(dtNow)) + ":" + CStr(Second(dtNow))
            arrFields(11) = "LastModifiedDate = '" & dtToday & "'"

            objEasyAccess = CreateObject("EasyAccess.biz")


            ' The row ID is passed both as the first argument and inside the where clause.
            rc = objEasyAccess.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objEasyAccess = Nothing

        End If

        ' The value is cleared again before the redirect, so it does not survive this request.
        AssociationDBID.Text = rc

        ' Dropping these keys clears the stored search criteria and the highlighted and locked
        ' association IDs before the page reloads.
        Session.Remove("ProjectHighlightedModuleAssociationID")
        Session.Remove("ProjectAssociationSearchCriteria")

        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("RecordLockProjectAssociationID")
        Session.Remove("ProjectAssociationSearchCriteria")

        ' The count check keeps SelectedIndex = 0 from failing on an empty list; the first item's
        ' text and value are then blanked.
        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = ""
            PreSavedCriteria.SelectedItem.Value = ""
        End If

        ' The drop-downs return to their first item, ready for a new entry.
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0

        AssociationDBID.Text = ""

        AssociatedID.Text = ""
        Description.Text = ""

        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""


        ' The delete button is restored and the Yes/No confirmation buttons are disabled.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' Redirecting reloads the page without the old form state.
        Response.Redirect("ProjectAssociations.aspx")

        ' This keeps normal flow from running into the error label.
        Exit Sub

' Trapped errors land here and end the handler with no message to the user.
modErr:

    End Sub


End Class
