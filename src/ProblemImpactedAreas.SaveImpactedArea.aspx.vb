Imports System.Web.UI.WebControls
Imports System.Data.SqlTypes
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Literal whose text is written into the page as-is. Here it carries a client-side VBScript
    ''' MsgBox block rather than plain text.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

#End Region

    ''' <summary>
    ''' First step of a two-step delete. It only switches the buttons into a confirmation state.
    ''' Yes_Click later removes the row, or No_Click undoes the state.
    ''' </summary>
    Private Sub DeleteImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteImpactedArea.Click
        ' When the session value Tracing is "False", runtime errors jump to the label and the
        ' handler ends quietly. For any other value, including a missing one, errors propagate to
        ' the ASP.NET error or trace output.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' An empty DBID means no impacted area row is loaded, so a message box script is emitted
        ' and nothing changes. Messages come from Application state, keyed by the session language
        ' plus the English text; for example, language "English" reads the key "English Please
        ' select an Impacted Area.".
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Impacted Area.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The timeout check comes after the selection check, so a missing selection is reported
        ' even when the session has expired.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Disabling Delete while Yes and No are enabled forces an answer before another delete can
        ' start. No_Click re-enables it.
        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteImpactedArea.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Yes.Visible = True
        No.Visible = True

ErrorHandler:
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' DBID is checked again on confirm because the page posts back between the two clicks. A
        ' non-numeric value leaves without deleting, since the ID is placed unquoted in the
        ' condition.
        Dim DBIDSelect As Object = DBID.Text
        If Not IsNumeric(DBIDSelect) Then Exit Sub
        Dim obj As Object

        obj = CreateObject("EasyAccess.biz")
        ' The condition limits the delete to this area row and to the Problem held in session
        ' RecordLockProblemID, with single quotes doubled. ID 42 and problem O'1 give
        ' "ImpactedAreaID= 42 AND EAModule = 'Problem' AND EAModuleID = 'O''1'".
        Dim Deleted As Boolean = obj.EADelete("ImpactedArea", "ImpactedAreaID= " & DBIDSelect & " AND EAModule = 'Problem' AND EAModuleID = '" & Replace(Session("RecordLockProblemID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        ClearDirtyData()
        ClearFields()

        ' SaveImpactedArea_Click builds its update condition from this key, so it is dropped here.
        ' The redirect then reloads the page and ends the request by raising ThreadAbortException.
        Session.Remove("RecordLockProblemImpactedAreaID")
        Response.Redirect("ProblemImpactedAreas.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation set up by DeleteImpactedArea_Click and restores the localized
    ''' "Delete" caption. Yes and No are disabled but stay visible.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Yes.Enabled = False
        No.Enabled = False
        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Delete")
        DeleteImpactedArea.Enabled = True

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Builds an array of "Column = 'value'" fragments from the form. It then either inserts a new
    ''' row (empty DBID) or updates the row whose ID is held in session, and reloads the page.
    ''' </summary>
    Private Sub SaveImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveImpactedArea.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The array has 256 slots, but only indexes 0 to 12 are filled here. Slots not set, such
        ' as 2 when Company has no selection or 9 and 12 on an update, are passed on as Nothing.
        Dim Serials(255) As Object
        Dim Serial As String
        Dim SavedID As Object
        Dim DBIDSelect As Object
        Dim RecordSets As New ADODB.Recordset
        Dim Condition As Object
        Dim FiscalMonth As String

        ' Slots 0 and 1 tie the row to the Problem module and to the Problem ID held in session.
        Serials(0) = "EAModule = 'Problem'"
        Serials(1) = "EAModuleID = '" & Replace(Session("RecordLockProblemID"), "'", "''") & "'"
        If Not IsNothing(Company.SelectedItem) Then
            ' The dropdowns hold a single-space placeholder at index 0, filled by the list
            ' handlers of this page. Choosing it stores an empty string instead of a space, and
            ' the same holds for slots 3 to 7.
            If Not Company.SelectedItem.Text = " " Then
                Serials(2) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(2) = "Company = ''"
            End If
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            If Not BusinessUnit.SelectedItem.Text = " " Then
                Serials(3) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(3) = "BusinessUnit = ''"
            End If
        End If
        If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
            If Not ImpactedAreaSite.SelectedItem.Text = " " Then
                Serials(4) = "Site = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(4) = "Site = ''"
            End If
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            If Not Organization.SelectedItem.Text = " " Then
                Serials(5) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(5) = "Organization = ''"
            End If
        End If
        If Not IsNothing(Department.SelectedItem) Then
            If Not Department.SelectedItem.Text = " " Then
                Serials(6) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(6) = "Department = ''"
            End If
        End If
        If Not IsNothing(Status.SelectedItem) Then
            If Not Status.SelectedItem.Text = " " Then
                Serials(7) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                Serials(7) = "Status = ''"
            End If
        End If
        If Not IsNothing(Description.Text) Then
            Serials(8) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            Serials(8) = "Description = ''"
        End If

        ' A new row also records Submitter and CreateDate. An update sets only the modifier slots
        ' and leaves 9 and 12 empty.
        If DBID.Text = "" Then
            Serials(9) = "Submitter = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            Serials(10) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            If Not Trim(Now).Length = 0 And IsDate(Now) Then
                FiscalMonth = ""
                Dim dtNow As Date = Now
                ' Date parts are joined without zero padding, so 9:07:03 becomes "9:7:3". The same
                ' text goes into both LastModifiedDate and CreateDate.
                FiscalMonth = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                Serials(11) = "LastModifiedDate = '" & Trim(FiscalMonth) & "'"
                Serials(12) = "CreateDate = '" & Trim(FiscalMonth) & "'"

            End If
        Else
            FiscalMonth = ""
            Dim dtNow As Date = Now
            FiscalMonth = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Serials(10) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            Serials(11) = "LastModifiedDate = '" & Trim(FiscalMonth) & "'"

        End If

        If Trim(DBID.Text) = "" Then
            Dim obj As Object

            obj = CreateObject("EasyAccess.biz")
            ' The returned ID is written to DBID and to session, so the next save from the same
            ' page takes the update branch.
            SavedID = obj.EASave("ImpactedArea", "ImpactedAreaID", Serials, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            DBID.Text = SavedID

            ImpactedAreasLabel.Text = Application.Item(Session("Language") & " Impacted Area")
            Session.Add("RecordLockProblemImpactedAreaID", SavedID)

        Else
            ' The update is keyed on the session ID rather than DBID.Text, so the two must refer
            ' to the same row.
            Condition = "ImpactedAreaID = " & Session("RecordLockProblemImpactedAreaID")
            Serial = Session("LoginID")
            DBIDSelect = Session("RecordLockProblemImpactedAreaID")
            Dim obj As Object

            obj = CreateObject("EasyAccess.biz")
            SavedID = obj.EAUpdate(DBIDSelect, "ImpactedArea", Condition, Serial, Serials, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            ImpactedAreasLabel.Text = "Impacted Area " & DBID.Text & "for Problem " & Session("RecordLockProblemID")
        End If

        ' After a save, the Save button reads "Modify" and the delete confirmation is reset.
        SaveImpactedArea.Text = Application.Item(Session("Language") & " Modify")
        DeleteImpactedArea.Enabled = True
        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        BindData()
        Response.Redirect("ProblemImpactedAreas.aspx")

ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, which lands here
        ' when the handler is active. It is filtered out so only real failures reach ShowMessage.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
