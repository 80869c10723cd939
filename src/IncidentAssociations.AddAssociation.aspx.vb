' Saves a link between the incident currently locked for editing and another module record. The
' click handler checks the form in a fixed order and stops at the first problem, showing a
' localized message box in the browser. It then builds an array of column assignments, looks for
' an existing association with the same key values, and either inserts a new row or updates the
' row named in AssociationDBID. Session state supplies the incident ID, login, language and
' message-box title. After a save, the handler clears association-related session entries, resets
' the form and redirects back to the page.
Imports System.Web.UI

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The result is decided by the first check that fails. Each failed check writes a script into
    ''' ErrorMessage and exits, so nothing is saved until every check passes, including the
    ''' duplicate lookup.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAssociation.Click
        ' The error handler is only armed when Tracing is the string "False". With tracing on,
        ' runtime errors propagate instead of jumping to the label at the end of the method.
        If Session("Tracing") = "False" Then
            On Error GoTo AddAssociation_ClickError
        End If

        ' Response.Redirect ends the request by default, so an expired session never reaches the
        ' checks below.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bookmark As Object
        Dim objBiz As Object
        Dim rsData As DataSet
        ' The array has 256 slots, but only slots 0 to 11 are filled, and the unused slots stay
        ' Nothing.
        Dim strfields(255) As Object
        Dim lngEAModuleID As Long
        Dim lngAssociationDBID As Long

        If AssociatedEAModule.SelectedItem.Text = "" Then
            ' The message text comes from Application state, under a key made of the session
            ' language followed by the English sentence. It is then wrapped in a VBScript MsgBox
            ' call that runs when the label renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an EAModule to Associate with this Incident.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated IncidentID.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If EAModuleID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function" & "to select an Item.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The ID must parse as a Long because it is concatenated without quotes into strfields(5)
        ' and into both lookup filters.
        If Not Long.TryParse(EAModuleID.Text, lngEAModuleID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function" & "to select an Item.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' RecordLockIncidentID identifies the incident being edited and becomes the EAModuleID of
        ' the association.
        If Session("RecordLockIncidentID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must be updating an Incident in order to create Associations.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Association Type. Use the Search function to select an Item.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Status of the Association.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            ' The selected item's Value is stored as the primary type and its Text as the
            ' secondary type. Single quotes are doubled so they stay inside the SQL string
            ' literal.
            strfields(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            strfields(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            strfields(0) = "PrimaryAssociationType = ''"
            strfields(1) = "SecondaryAssociationType = ''"
        End If
        Dim strCurrentDateTime As String
        Dim dtNow As Date = Now()
        ' The parts are not zero-padded: month 3, day 7, hour 14, minute 5 and second 9 give "-3-7
        ' 14:5:9".
        strCurrentDateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        strfields(2) = "EAModuleID = " & Session("RecordLockIncidentID")
        strfields(3) = "EAModule = 'Incident'"
        ' Both descriptions are cut to their first 50 characters before quotes are doubled. The
        ' full Description in slot 9 is not cut.
        strfields(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"

        strfields(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        strfields(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"

        strfields(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        strfields(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        strfields(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        ' This check runs after the fields are built but before any database call. It only blocks
        ' a link to the same incident ID when the chosen module is "Incident".
        If AssociatedEAModule.SelectedItem.Text = "Incident" And EAModuleID.Text = Session("RecordLockIncidentID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You cannot Associate an Incident to itself. Please select another Item to Associate.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty AssociationDBID means no existing row was loaded, so a new row is inserted.
        If Trim(AssociationDBID.Text) = "" Then 'new association

            objBiz = CreateObject("BizClass.NET")
            ' The duplicate filter compares type, module, IDs and status, but not the
            ' descriptions. Any returned row therefore rejects the save, even when only the
            ' description text differs.
            rsData = objBiz.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Incident' And EAModuleID = " & Session("RecordLockIncidentID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsData.Tables(0).Rows.Count > 0 Then
                rsData.Dispose()
                objBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                rsData.Dispose()
                objBiz = Nothing

                ' Slots 10 and 11 carry creation audit columns here, and the update branch reuses
                ' the same slots for modification audit columns.
                strfields(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strfields(11) = "CreateDate = '" & strCurrentDateTime & "'"

                objBiz = CreateObject("BizClass.NET")
                bookmark = objBiz.EASave("Association", "AssociationID", strfields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBiz = Nothing

            End If
        Else    'modify existing association

            ' A non-numeric ID exits silently, with no message shown.
            If Not Long.TryParse(AssociationDBID.Text, lngAssociationDBID) Then
                Exit Sub
            End If

            objBiz = CreateObject("BizClass.NET")
            ' The filter matches the insert branch but excludes the row being edited, so saving a
            ' row with unchanged values does not count itself as a duplicate.
            rsData = objBiz.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'" & " And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'" & " And EAModule = 'Incident' And EAModuleID = " & Session("RecordLockIncidentID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsData.Tables(0).Rows.Count > 0 Then
                rsData.Dispose()
                objBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                rsData.Dispose()
                objBiz = Nothing

                strfields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strfields(11) = "LastModifiedDate = '" & strCurrentDateTime & "'"

                objBiz = CreateObject("BizClass.NET")
                ' The row is addressed both by the ID argument and by an AssociationID filter. The
                ' ID was already checked as numeric.
                bookmark = objBiz.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), strfields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBiz = Nothing
            End If
        End If

        AssociationDBID.Text = bookmark

        ' Removing these cached highlight, search and lock entries makes the page start without a
        ' selection or saved search when it reloads.
        Session.Remove("IncidentHighlightedModuleAssociationID")
        Session.Remove("IncidentAssociationSearchCriteria")

        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("RecordLockIncidentAssociationID")
        Session.Remove("IncidentAssociationSearchCriteria")

        ' Setting SelectedIndex on an empty list throws, so the reset only runs when the list has
        ' items.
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
        AssociatedEAModule.SelectedItem.Text = ""
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        ' The delete button caption and state are restored, and the Yes and No buttons are
        ' disabled until a delete is requested again.
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' The redirect reloads the page with a fresh request, so the control values set above are
        ' not rendered.
        Response.Redirect("IncidentAssociations.aspx")
' A runtime error jumps here when the handler is armed, and the method then ends without any
' message.
AddAssociation_ClickError:
    End Sub

End Class
