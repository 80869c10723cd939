Option Strict Off
Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class SLAAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form, rejects a duplicate, then inserts a new Association row when
    ''' AssociationDBID is blank or updates that row otherwise. On success it resets the form and
    ''' the session keys and redirects back to this page.
    ''' </summary>
    Private Sub AddAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAssociation.Click
        If Session("Tracing") = "False" Then
            ' When Session("Tracing") is exactly "False", runtime errors jump to L0, which shows
            ' them in a client-side MsgBox; otherwise they reach the caller.
            On Error GoTo L0
        End If

        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request by raising ThreadAbortException, which the handler at L0
            ' leaves unreported.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Slots 0 to 11 receive "Column = value" assignment strings below; the remaining slots
        ' stay Nothing.
        Dim fieldValues(255) As Object
        Dim newAssociationID, saveBiz, getBiz As Object
        Dim rs As New ADODB.Recordset
        Dim dateStamp As String

        ' The checks run in this order and the first failure returns without saving. Its message
        ' is a VBScript MsgBox whose text is looked up in Application under the session language
        ' followed by the English text.
        If AssociatedEAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an EAModule to Associate with this SLA.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociatedID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Associated SLAID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If EAModuleID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' RecordLockSLAID is the SLA being edited; it becomes the primary side of the association.
        If Session("RecordLockSLAID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating an SLA in order to create Associations.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssociationType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Association type. Use the Search function to select an Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The selected type's value is stored as the primary type and its text as the secondary
        ' type; single quotes are doubled so the values fit inside SQL string literals.
        If Not IsNothing(AssociationType.SelectedItem) Then
            fieldValues(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
            fieldValues(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldValues(0) = "PrimaryAssociationType = ''"
            fieldValues(1) = "SecondaryAssociationType = ''"
        End If

        Dim dtNow As Date = Now
        ' The parts are not zero-padded, so a time of 9:05:03 is written as "9:5:3".
        dateStamp = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        ' The edited SLA is always the primary side with EAModule 'SLA', and the chosen item is
        ' the associated side. Val reads leading digits only, so "12abc" gives 12 and non-numeric
        ' text gives 0.
        fieldValues(2) = "EAModuleID = " & Session("RecordLockSLAID")
        fieldValues(3) = "EAModule = 'SLA'"
        ' Truncation to 50 characters happens before quote doubling, so the stored text is still
        ' at most 50 characters.
        fieldValues(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
        fieldValues(5) = "AssociatedEAModuleID = " & Val(EAModuleID.Text)
        fieldValues(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
        fieldValues(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
        fieldValues(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        fieldValues(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

        ' A row linking an SLA to its own ID is refused before any database call.
        If AssociatedEAModule.SelectedItem.Text = "SLA" And EAModuleID.Text = Session("RecordLockSLAID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You cannot Associate an SLA to itself. Please select another item to Associate.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank AssociationDBID means a new record. EAGet is asked for at most one row with
        ' identical values, and any match blocks the save.
        If Trim(AssociationDBID.Text) = "" Then
            getBiz = CreateObject("EasyAccess.biz")
            rs = getBiz.EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'SLA' And EAModuleID = " & Session("RecordLockSLAID") & " And AssociatedEAModuleID = " & Val(EAModuleID.Text) & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.Close()
                getBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            rs.Close()
            getBiz = Nothing

            ' Slots 10 and 11 hold Submitter and CreateDate here; the update branch puts
            ' LastModifiedBy and LastModifiedDate in the same slots.
            fieldValues(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            dateStamp = ""
            dateStamp = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            fieldValues(11) = "CreateDate = '" & Trim(dateStamp) & "'"

            saveBiz = CreateObject("EasyAccess.biz")
            ' EASave receives the whole fieldValues array and its return value is kept as the new
            ' association ID.
            newAssociationID = saveBiz.EASave("Association", "AssociationID", fieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            saveBiz = Nothing
        Else
            getBiz = CreateObject("EasyAccess.biz")
            ' This is the same duplicate check, but it excludes the row being edited, so saving an
            ' unchanged record does not match itself.
            rs = getBiz.EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'SLA' And EAModuleID = " & Session("RecordLockSLAID") & " And AssociatedEAModuleID = " & Val(EAModuleID.Text) & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & Val(AssociationDBID.Text), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.Close()
                getBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            rs.Close()
            getBiz = Nothing

            fieldValues(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            fieldValues(11) = "LastModifiedDate = '" & dateStamp & "'"

            saveBiz = CreateObject("EasyAccess.biz")
            ' The row is targeted by an "AssociationID = n" criterion built from the same Val
            ' conversion.
            newAssociationID = saveBiz.EAUpdate(AssociationDBID.Text, "Association", "AssociationID = " & Val(AssociationDBID.Text), Session("LoginID"), fieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            saveBiz = Nothing
        End If

        AssociationDBID.Text = newAssociationID

        ' Clearing the highlight, record-lock and search keys means the reloaded page has no
        ' association selected.
        Session.Remove("SLAHighlightedModuleAssociationID")
        Session.Remove("SLAAssociationSearchCriteria")
        Session.Remove("HighlightedSLAAssociationID")
        Session.Remove("RecordLockSLAAssociationID")
        Session.Remove("SLAAssociationSearchCriteria")

        ' The first item's text and value are blanked in place rather than only being selected.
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

        ' These lines restore the delete button from its "Are you sure?" confirmation state.
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The redirect reloads the page, so on success the code below L0 never runs.
        Response.Redirect("SLAAssociations.aspx")
L0:
        ' Other errors close any open recordset. Err.Description then has double quotes turned
        ' into apostrophes and line breaks into spaces, so the VBScript string literal stays
        ' intact on one line.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
