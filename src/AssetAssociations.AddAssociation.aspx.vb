Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Math
Imports System.Configuration.ConfigurationManager


Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form and builds the Clause array of column assignments. It then inserts a new
    ''' Association when AssociationDBID is empty, or updates the row that AssociationDBID names,
    ''' each time after a duplicate check. On success it clears the association session keys and the
    ''' form and redirects back to AssetAssociations.aspx. Every failed check writes a message and
    ''' exits before anything is saved.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click


        ' With tracing off, any runtime error jumps to Bypass at the end, so the handler ends
        ' silently with no message; with tracing on, errors reach the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Bypass
        End If

        ' A missing LoggedIn key means the session has expired, so the user is sent to the login
        ' page with the SessionTimeout flag.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Clause(255) As Object
        Dim nextID As Object
        Dim EASaveBiz As Object
        Dim EAGetBiz As Object
        Dim rs As New ADODB.Recordset
        Dim CreateDate As String

        If AssociatedEAModule.SelectedItem.Text = "" Then
            ' The message is looked up in Application state under the session language, a space
            ' and the English sentence, and is emitted into ErrorMessage as a VBScript MsgBox
            ' block that shows when the page loads.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an EAModule to Associate with this Asset.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Associated AssetID.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Like "*[!0-9]*" matches any text holding a non-digit, so together with the empty check
        ' only all-digit IDs pass: "42" is accepted, while "4a", "-1" and " 42" are not. The ID is
        ' placed unquoted as a number in the clauses and filters below.
        If EAModuleID.Text = "" Or EAModuleID.Text Like "*[!0-9]*" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' RecordLockAssetID holds the asset open for update and becomes the association's owning
        ' EAModuleID, so without it there is nothing to attach to.
        If IsNothing(Session("RecordLockAssetID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating an Asset in order to create Associations.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Association Type. Use the Search function to select an Item.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Status of the Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            ' The type list's Value becomes PrimaryAssociationType and its Text becomes
            ' SecondaryAssociationType; single quotes are doubled so each value stays inside its
            ' SQL string literal.
            Clause(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            Clause(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            Clause(0) = "PrimaryAssociationType = ''"
            Clause(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now()
        ' Date parts are not zero-padded, so month 3 and minute 7 appear as "3" and "7", not "03"
        ' and "07". The update path stores this string as LastModifiedDate.
        CreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        Clause(2) = "EAModuleID = " & Session("RecordLockAssetID")
        Clause(3) = "EAModule = 'Asset'"
        ' Descriptions are cut to 50 characters before quotes are doubled, so the escaped literal
        ' may run past 50 characters while the stored text does not; the general Description below
        ' has no such limit.
        Clause(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        Clause(5) = "AssociatedEAModuleID = " & EAModuleID.Text
        Clause(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        Clause(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        Clause(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Clause(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        ' Blocks associating the open asset with itself, which applies only when the associated
        ' module is Asset and the typed ID equals the locked asset ID.
        If AssociatedEAModule.SelectedItem.Text = "Asset" And EAModuleID.Text = Session("RecordLockAssetID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You cannot Associate an Asset to itself. Please select another item to Associate.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' AssociationDBID must be empty for an insert or all digits for an update; anything else
        ' ends the handler with no message and no save.
        If Trim(AssociationDBID.Text) Like "*[!0-9]*" Then
            Exit Sub
        End If

        'Search for duplicates
        If Trim(AssociationDBID.Text) = "" Then

            'This is a new insert. Check to make sure it isn't a duplicate.
            EAGetBiz = CreateObject("EasyAccess.biz")
            ' Any existing row for this asset with the same type pair, the same associated module
            ' and ID, and the same status counts as a duplicate. Descriptions are not compared, so
            ' rows that differ only in description are rejected.
            rs = EAGetBiz.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Asset' And EAModuleID = " & Session("RecordLockAssetID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.Close()
                EAGetBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                rs.Close()
                EAGetBiz = Nothing
            End If


            'This is a brand new insert
            Clause(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            CreateDate = ""
            CreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            ' New rows record Submitter and CreateDate in slots 10 and 11; the update path fills
            ' the same slots with LastModifiedBy and LastModifiedDate instead.
            Clause(11) = "CreateDate = '" & Trim(CreateDate) & "'"
            EASaveBiz = CreateObject("EasyAccess.biz")
            nextID = EASaveBiz.EASave("Association", "AssociationID", Clause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASaveBiz = Nothing
        Else

            'This is an update. The Association must belong to the Asset being updated.
            EAGetBiz = CreateObject("EasyAccess.biz")
            ' The edited row must belong to the locked asset. If no row has this AssociationID
            ' together with EAModule 'Asset' and the locked EAModuleID, the handler exits with no
            ' message and nothing is changed.
            rs = EAGetBiz.EAGet("Association", "AssociationID", "AssociationID = " & Trim(AssociationDBID.Text) & " And EAModule = 'Asset' And EAModuleID = " & Session("RecordLockAssetID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                rs.Close()
                EAGetBiz = Nothing
                Exit Sub
            End If
            rs.Close()

            ' This is the insert path's duplicate filter with the edited row excluded. Saving row
            ' 7 unchanged matches only row 7, which the Not AssociationID = 7 term removes, so no
            ' duplicate is reported.
            rs = EAGetBiz.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Asset' And EAModuleID = " & Session("RecordLockAssetID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & AssociationDBID.Text, 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.Close()
                EAGetBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                rs.Close()
                EAGetBiz = Nothing
            End If

            Clause(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Clause(11) = "LastModifiedDate = '" & CreateDate & "'"

            EASaveBiz = CreateObject("EasyAccess.biz")
            nextID = EASaveBiz.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & AssociationDBID.Text, Session("LoginID"), Clause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASaveBiz = Nothing

        End If


        AssociationDBID.Text = nextID

        'Remove all clutter
        Session.Remove("AssetHighlightedModuleAssociationID")
        Session.Remove("AssetAssociationSearchCriteria")
        Session.Remove("HighlightedAssetAssociationID")
        Session.Remove("RecordLockAssetAssociationID")
        Session.Remove("AssetAssociationSearchCriteria")
        ' The count check avoids selecting index 0 and reading SelectedItem when the
        ' saved-criteria list has no items.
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
        ' Puts the delete button back from its "Are you sure?" confirmation state and disables Yes
        ' and No, as No_Click does.
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Response.Redirect("AssetAssociations.aspx")

' Error target for the tracing-off case; reaching it ends the handler without a message or a
' redirect.
Bypass:
    End Sub

End Class
