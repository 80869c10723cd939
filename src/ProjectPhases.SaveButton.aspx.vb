Imports System.Resources
Imports System.Data.SqlClient

Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Validates the form and then saves the phase through the "EasyAccess.biz" object. The phase's
    ''' categorization is saved first, and then the phase itself, which is inserted when DBID is
    ''' empty and updated otherwise. Finally the grid is rebound. Each field becomes a "Column =
    ''' value" string in args at a fixed position, and EASave or EAUpdate receives the whole array.
    ''' </summary>
    Private Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save.Click
        ' When errors are trapped, any failure below jumps to errorhandler at the end, which shows
        ' the error's description in a message box instead of letting the error surface.
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If

        If Session.Item("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by throwing ThreadAbortException. When errors are
            ' trapped, that exception reaches errorhandler, which skips the message for this type,
            ' so the user simply lands on the login page.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Code Begin
        '****************************************************
        Dim strUser As String
        ' This object is used only for the permission check and is released on both branches right
        ' after it.
        Dim oBiz As New bizClass
        ' The 256 slots are more than needed. Only the positions filled below are set, and every
        ' other slot stays Nothing.
        Dim args(255) As Object
        Dim myTable() As Object
        Dim thisID As String
        Dim alistingID As Long
        Dim RecordName As String
        Dim myRecordset As ADODB.Recordset
        Dim sSQL As String
        Dim myValue As Object
        Dim myExpression As String
        Dim LastChangedDate As String
        Dim TempToday As Date
        Dim lists As Object
        Dim myCategorizationID As Object

        '****************************************************

        If oBiz.CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Modify", "Project") = False Then
            ' A refusal ends the save before anything is written, so the database and the form are
            ' left as they were.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " You do not have permissions to Modify a Project."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            oBiz = Nothing
            Exit Sub
        Else
            oBiz = Nothing
        End If

        ' The checks run in this order and only the first failure is reported, each ending the
        ' save before any write. Name, Sequence and Description are required. Dates and numbers
        ' may be blank but must parse when given.
        If Trim(Name.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " Please enter a Name for the Phase."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Sequence.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " Please enter the Sequence. Please use a whole Number."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Sequence.Text) <> "" AndAlso Long.TryParse(Trim(Sequence.Text), 0) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " Please enter a Sequence as a whole Number."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Only the Sequence failures return focus to the field.
            SetFocus(Sequence)
            Exit Sub
        ElseIf Trim(Description.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " Please enter the Description."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ProposedStart.Text <> "" And IsDate(ProposedStart.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " The Proposed Start Date is not a correct Date / Time format. Please use the Calendar to select."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ActualStart.Text <> "" And IsDate(ActualStart.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " The Actual Start Date is not a correct Date / Time format. Please use the Calendar to select."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ProposedEnd.Text <> "" And IsDate(ProposedEnd.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " The Proposed End Date is not a correct Date / Time format. Please use the Calendar to select."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ActualEnd.Text <> "" And IsDate(ActualEnd.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " The Actual End Date is not a correct Date / Time format. Please use the Calendar to select."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Deadline.Text <> "" And IsDate(Deadline.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " The Deadline Date is not a correct Date / Time format. Please use the Calendar to select."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf (Trim(Duration.Text) <> "" AndAlso IsNumeric(Duration.Text) = False) OrElse (Trim(ProjectedCost.Text) <> "" AndAlso IsNumeric(ProjectedCost.Text) = False) OrElse (Trim(CurrentCost.Text) <> "" AndAlso IsNumeric(CurrentCost.Text) = False) OrElse (Trim(ActualCost.Text) <> "" AndAlso IsNumeric(ActualCost.Text) = False) OrElse (Trim(PercentageCompleted.Text) <> "" AndAlso IsNumeric(PercentageCompleted.Text) = False) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session.Item("Language")) & " Please enter Duration, Costs and Percentage Completed as Numbers."" , vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' ReDim without Preserve gives a fresh array, so nothing from the earlier declaration
        ' carries over.
        ReDim args(255)
        myRecordset = New ADODB.Recordset


        If IsNothing(Session.Item("RecordLockProjectID")) = False Then
            ' This condition ties the phase to the project that BindData lists. Without a project
            ' ID in the session, args(0) stays Nothing.
            args(0) = "ProjectID = " & Session.Item("RecordLockProjectID")
        End If

        If Trim(Name.Text).Length <> 0 Then
            args(1) = "PhaseName = '" & Replace(Trim(Name.Text), "'", "''") & "'"
        End If

        If Trim(Name.Text).Length <> 0 Then
            args(2) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            args(2) = "Description = ''"
        End If

        If Trim(Sequence.Text).Length <> 0 Then
            args(3) = "Sequence = " & Sequence.Text
        End If

        If Trim(Duration.Text).Length <> 0 Then
            ' A comma becomes a period, so "2,5" is written as 2.5. A blank duration is written as
            ' NULL.
            args(4) = "Duration = " & Replace(Duration.Text, ",", ".")
        Else
            args(4) = "Duration = NULL"
        End If

        If Trim(ProposedStart.Text).Length <> 0 And IsDate(ProposedStart.Text) = True Then
            LastChangedDate = ""
            ' CDate reads the text in the current culture. The parts are then joined in a fixed
            ' year-month-day order with no zero padding, so a time of 9:05 becomes "9:5:0". The
            ' same pattern is repeated for the other four dates.
            LastChangedDate = Year(CDate(ProposedStart.Text)) & "-" & Month(CDate(ProposedStart.Text)) & "-" & Day(CDate(ProposedStart.Text)) & " " & Hour(CDate(ProposedStart.Text)) & ":" & Minute(CDate(ProposedStart.Text)) & ":" & Second(CDate(ProposedStart.Text))
            args(5) = "ProposedStart = '" & Trim(LastChangedDate) & "'"
        Else
            args(5) = "ProposedStart = NULL"
        End If

        If Trim(ActualStart.Text).Length <> 0 And IsDate(ActualStart.Text) = True Then
            LastChangedDate = ""
            LastChangedDate = Year(CDate(ActualStart.Text)) & "-" & Month(CDate(ActualStart.Text)) & "-" & Day(CDate(ActualStart.Text)) & " " & Hour(CDate(ActualStart.Text)) & ":" & Minute(CDate(ActualStart.Text)) & ":" & Second(CDate(ActualStart.Text))
            args(6) = "ActualStart = '" & Trim(LastChangedDate) & "'"
        Else
            args(6) = "ActualStart = NULL"
        End If

        If Trim(ProposedEnd.Text).Length <> 0 And IsDate(ProposedEnd.Text) = True Then
            LastChangedDate = ""
            LastChangedDate = Year(CDate(ProposedEnd.Text)) & "-" & Month(CDate(ProposedEnd.Text)) & "-" & Day(CDate(ProposedEnd.Text)) & " " & Hour(CDate(ProposedEnd.Text)) & ":" & Minute(CDate(ProposedEnd.Text)) & ":" & Second(CDate(ProposedEnd.Text))
            args(7) = "ProposedEnd = '" & Trim(LastChangedDate) & "'"
        Else
            args(7) = "ProposedEnd = NULL"
        End If

        If Trim(ActualEnd.Text).Length <> 0 And IsDate(ActualEnd.Text) = True Then
            LastChangedDate = ""
            LastChangedDate = Year(CDate(ActualEnd.Text)) & "-" & Month(CDate(ActualEnd.Text)) & "-" & Day(CDate(ActualEnd.Text)) & " " & Hour(CDate(ActualEnd.Text)) & ":" & Minute(CDate(ActualEnd.Text)) & ":" & Second(CDate(ActualEnd.Text))
            args(8) = "ActualEnd = '" & Trim(LastChangedDate) & "'"
        Else
            args(8) = "ActualEnd = NULL"
        End If

        If Trim(Deadline.Text).Length <> 0 And IsDate(Deadline.Text) = True Then
            LastChangedDate = ""
            LastChangedDate = Year(CDate(Deadline.Text)) & "-" & Month(CDate(Deadline.Text)) & "-" & Day(CDate(Deadline.Text)) & " " & Hour(CDate(Deadline.Text)) & ":" & Minute(CDate(Deadline.Text)) & ":" & Second(CDate(Deadline.Text))
            args(9) = "Deadline = '" & Trim(LastChangedDate) & "'"
        Else
            args(9) = "Deadline = NULL"
        End If

        If Trim(ProjectedCost.Text).Length <> 0 Then
            ' CDec parses in the current culture and the invariant output always uses a period.
            ' Under a culture whose decimal separator is a comma, "1234,5" is written as 1234.5.
            ' The same conversion is used for the other two cost fields.
            args(10) = "ProjectedCost = " & CDec(Trim(ProjectedCost.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            args(10) = "ProjectedCost = NULL"
        End If

        If Trim(CurrentCost.Text).Length <> 0 Then
            args(11) = "CurrentCost = " & CDec(Trim(CurrentCost.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            args(11) = "CurrentCost = NULL"
        End If

        If Trim(ActualCost.Text).Length <> 0 Then
            args(12) = "ActualCost = " & CDec(Trim(ActualCost.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            args(12) = "ActualCost = NULL"
        End If

        If Trim(PercentageCompleted.Text).Length <> 0 Then
            ' Unlike the costs, the percentage is written as typed, with only commas turned into
            ' periods.
            args(13) = "PercentageCompleted = " & Replace(Trim(PercentageCompleted.Text), ",", ".")
        Else
            args(13) = "PercentageCompleted = NULL"
        End If

        If Trim(Tier1.Text).Length <> 0 Then
            args(14) = "Tier1 = '" & Replace(Trim(Tier1.Text), "'", "''") & "'"
        Else
            args(14) = "Tier1 = ''"
        End If

        If Trim(Tier2.Text) <> "" Then
            args(15) = "Tier2 = '" & Replace(Trim(Tier2.Text), "'", "''") & "'"
        Else
            ' A blank Tier2 defaults to the trimmed phase name in the phase record.
            args(15) = "Tier2 = '" & Replace(Trim(Name.Text), "'", "''") & "'"
            ' The name is written back to the form, so the Version condition built below, and
            ' later postbacks, see the same value.
            Tier2.Text = Name.Text
        End If

        If Trim(Tier3.Text).Length <> 0 Then
            args(16) = "Tier3 = '" & Replace(Trim(Tier3.Text), "'", "''") & "'"
        Else
            args(16) = "Tier3 = ''"
        End If

        If Trim(Tier4.Text).Length <> 0 Then
            args(17) = "Tier4 = '" & Replace(Trim(Tier4.Text), "'", "''") & "'"
        Else
            args(17) = "Tier4 = ''"
        End If

        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            args(18) = "Status = '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "'"
        Else
            args(18) = "Status = ''"
        End If

        If Trim(Comments.Text).Length <> 0 Then
            args(19) = "Comments = '" & Replace(Trim(Comments.Text), "'", "''") & "'"
        Else
            args(19) = "Comments = ''"
        End If


        LastChangedDate = ""
        Dim dtNow As Date = Now
        ' The timestamp comes from this server's clock through Now and uses the same unpadded
        ' format. It feeds LastModifiedDate, and CreateDate on insert.
        LastChangedDate = Trim(Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow))

        ' myTable carries the categorization fields, built from the four tiers plus fixed blank
        ' Company and EAModule values.
        ReDim myTable(255)

        ' Tier1 is stored even when blank, as an empty Product.
        myTable(0) = "Product = '" & Replace(Tier1.Text, "'", "''") & "'"
        sSQL = "Product = '" & Replace(Tier1.Text, "'", "''") & "'"

        If IsNothing(Tier2.Text) = False And Trim(Tier2.Text) <> "" Then
            myTable(1) = "Version = '" & Replace(Tier2.Text, "'", "''") & "'"
            sSQL = sSQL & " And Version = '" & Replace(Tier2.Text, "'", "''") & "'"
        Else
            myTable(1) = "Version = '" & Replace(Name.Text, "'", "''") & "'"
            sSQL = sSQL & " And Version = '" & Replace(Name.Text, "'", "''") & "'"
        End If

        If IsNothing(Tier3.Text) = False And Trim(Tier3.Text) <> "" Then
            myTable(2) = "Platform = '" & Replace(Tier3.Text, "'", "''") & "'"
            sSQL = sSQL & " And  Platform = '" & Replace(Tier3.Text, "'", "''") & "'"
        Else
            ' A blank Tier3 or Tier4 is stored as "-- All --" in the categorization, while the
            ' phase row above stores an empty string for the same field.
            myTable(2) = "Platform = '-- All --'"
            sSQL = sSQL & " And  Platform = '-- All --'"
        End If

        If IsNothing(Tier4.Text) = False And Trim(Tier4.Text) <> "" Then
            myTable(3) = "DB = '" & Replace(Tier4.Text, "'", "''") & "'"
            sSQL = sSQL & " And DB = '" & Replace(Tier4.Text, "'", "''") & "'"
        Else
            myTable(3) = "DB = '-- All --'"
            sSQL = sSQL & " And DB = '-- All --'"
        End If

        myTable(4) = "Company = ''"
        sSQL = sSQL & " And Company = ''"

        myTable(5) = "EAModule = ''"

        ' *************** Preparing Categorization ***************
        ' Add or update a Categorization
        If ProjectPhaseCategorizationID.Text = "" Then ' Add

            ' Create Categorizations
            lists = CreateObject("EasyAccess.biz")
            ' EASave returns the new key. Putting it in ProjectPhaseCategorizationID lets args(20)
            ' below refer to it, and makes the next save update this categorization instead of
            ' adding another.
            myValue = lists.EASave("Categorizations", "CategorizationID", myTable, Session("LoginType"), Session("LoginID"), Session.SessionID)
            lists = Nothing

            ProjectPhaseCategorizationID.Text = myValue
        Else 'Update

            ' Update Categorization
            myExpression = "CategorizationID = " & CLng(ProjectPhaseCategorizationID.Text)
            strUser = Replace(Session.Item("LoginID"), "'", "''")
            myCategorizationID = ProjectPhaseCategorizationID.Text
            lists = CreateObject("EasyAccess.biz")
            ' The categorization's own ID and a matching CategorizationID condition select the
            ' row. CLng fails on non-numeric text, and that error goes to errorhandler.
            myValue = lists.EAUpdate(myCategorizationID, "Categorizations", myExpression, strUser, myTable, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            lists = Nothing

        End If
        ' *** end of Categorization ***

        If Trim(ProjectPhaseCategorizationID.Text) <> "" Then
            ' This links the phase to the categorization saved just above.
            args(20) = "ProjectPhaseCategorizationID = " & CLng(ProjectPhaseCategorizationID.Text)
        Else
            args(20) = "ProjectPhaseCategorizationID = NULL"
        End If

        ' Based on DBID decide to update or create a new record
        If DBID.Text = "" Then
            ' On insert both dates get the same timestamp. Submitter and LastModifiedBy are filled
            ' only when LoginID is not blank.
            args(21) = "LastModifiedDate = '" & LastChangedDate & "'"
            args(22) = "CreateDate = '" & LastChangedDate & "'"

            If Trim(Session.Item("LoginID")).Length <> 0 Then
                args(23) = "Submitter = '" & Trim(Replace(Session.Item("LoginID"), "'", "''")) & "'"
                args(24) = "LastModifiedBy = '" & Trim(Replace(Session.Item("LoginID"), "'", "''")) & "'"
            End If

            'Code End
            '****************************************************

            lists = CreateObject("EasyAccess.biz")

            ' The returned ProjectPhaseID goes into DBID, so the next Save click takes the update
            ' branch.
            alistingID = lists.EASave("ProjectPhase", "ProjectPhaseID", args, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            DBID.Text = alistingID
            lists = Nothing

            Session.Remove("RecordLockProjectPhaseID")

            ' Remove then Add replaces the locked phase ID with the new record's ID.
            Session.Add("RecordLockProjectPhaseID", alistingID)

            ' The button caption switches to Modify because the record now exists.
            Save.Text = Application.Item("Item")(Session.Item("Language")) & " Modify"
        Else
            ' On update only positions 21 and 22 are filled, so CreateDate and Submitter are not
            ' sent and stay as they were.
            args(21) = "LastModifiedDate = '" & LastChangedDate & "'"

            If Trim(Session.Item("LoginID")).Length <> 0 Then
                args(22) = "LastModifiedBy = '" & Trim(Replace(Session.Item("LoginID"), "'", "''")) & "'"
            End If

            'Code End
            '****************************************************

            myExpression = "ProjectPhaseID = " & CLng(DBID.Text)
            strUser = Replace(Session.Item("LoginID"), "'", "''")
            ' Here the variable holds the phase ID, not a categorization ID.
            myCategorizationID = DBID.Text

            lists = CreateObject("EasyAccess.biz")
            myValue = lists.EAUpdate(myCategorizationID, "ProjectPhase", myExpression, strUser, args, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            lists = Nothing

            ' When the name differs from OriginalPhaseName, the phase name copied into ProjectItem
            ' rows is rewritten with a direct SQL statement, so those rows keep matching the
            ' phase.
            If Trim(Name.Text) <> Session.Item("OriginalPhaseName") Then
                lists = CreateObject("EasyAccess.biz")
                myValue = lists.EASQL("Update ProjectItem set ProjectPhase = '" & Replace(Trim(Name.Text), "'", "''") & "' Where ProjectPhaseID = " & CLng(DBID.Text), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                lists = Nothing
            End If

        End If
        Session.Remove("OriginalPhaseName")
        ' Both paths record the saved name, so the next rename is compared against it.
        Session.Add("OriginalPhaseName", Trim(Name.Text))

        Delete.Text = Application.Item("Item")(Session.Item("Language")) & " Delete"

        ' After a save, Delete is available again and Yes and No are disabled.
        Delete.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The grid is rebound so the new or changed phase appears in Sequence order.
        BindData()
        ' Exit Sub keeps the success path from running into the error handler.
        Exit Sub
errorhandler:
        ' The ThreadAbortException from a redirect gets no message. For any other error, double
        ' quotes are doubled and line breaks become spaces, so the description stays a single
        ' valid VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
