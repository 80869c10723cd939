' Handles clearing, two-step deletion and saving of impacted-area records that belong to the
' change whose ID is kept in session. Clicking Delete turns the button into a confirmation prompt
' and shows Yes and No; Yes deletes the record through a COM business object, and No puts the
' button back. Save gathers the identification dropdowns, status and description into an array of
' "column = 'value'" strings and then inserts or updates through the same object, depending on
' whether DBID is empty. Session keys for the record lock, the highlighted grid row and the page
' index carry state between these steps.
Imports System.Data.OleDb
Imports Crystaldecisions.CrystalReports.Engine
Imports System.Web.Mail
Imports System.Web.UI.WebControls

Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Blanks every form field and drops the session keys that tie the page to one record, then
    ''' sends the browser back to the page so it loads in its empty state.
    ''' </summary>
    Private Sub ClearFields()
        On Error GoTo PROC_ERR


        DBID.Text = ""
        Description.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        ' Status is rebuilt with a single blank entry so the list still has an item to select
        ' after clearing, while the other dropdowns are left empty.
        Status.Items.Clear()
        Status.Items.Add(" ")
        Status.Items(0).Text = ""

        Company.Items.Clear()
        BusinessUnit.Items.Clear()
        ImpactedAreaSite.Items.Clear()
        Organization.Items.Clear()
        Department.Items.Clear()

        ' Removing the lock key is what makes a later Save insert rather than update, and it also
        ' makes Yes_Click refuse any delete until a record is loaded again.
        Session.Remove("RecordLockChangeImpactedAreaID")
        Session.Remove("HighlightedChangeImpactedAreasDatagridID")
        Session.Remove("ChangeImpactedAreasPageIndex")
        SaveImpactedArea.Text = Application("Item")(Session("Language") & " Save")

        Response.Redirect("ChangeImpactedAreas.aspx")

PROC_EXIT:
        Exit Sub

' Errors are logged only when session tracing is "True"; both branches then leave quietly with no
' message to the user.
PROC_ERR:
        If Session("Tracing") = "True" Then
            Call LogError("Biz.ChangeImpactedAreas.ClearFields", Err.Description, Err.Number)
            Resume PROC_EXIT
        Else
            Resume PROC_EXIT
        End If
    End Sub

    Private Sub DeleteImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteImpactedArea.Click
        On Error GoTo PROC_ERR


        ' With no record loaded there is nothing to delete, so the user gets a client-side
        ' VBScript MsgBox built from the localized text instead.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & _
                "MsgBox  " & Chr(34) & " " & Application("Item")(Session("Language") & " Please select an Impacted Area.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            GoTo PROC_EXIT
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' This is the first of two delete steps: the button turns into a prompt and is disabled,
        ' and the real deletion happens only when Yes is clicked.
        DeleteImpactedArea.Text = Application("Item")(Session("Language") & " Are you sure?")

        DeleteImpactedArea.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Yes.Visible = True
        No.Visible = True

PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Session("Tracing") = "True" Then
            Call LogError("Biz.ChangeImpactedAreas.DeleteImpactedArea_Click", Err.Description, Err.Number)
            Resume PROC_EXIT
        Else
            Resume PROC_EXIT
        End If
    End Sub
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim ImpactedAreaID As Object
        Dim intResult As Boolean
        Dim BizObject
        On Error GoTo PROC_ERR


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Deletion continues only when DBID is numeric and, after trimming, equals the ID stored
        ' under the session lock key, so a changed textbox cannot point the delete at another
        ' record; a mismatch exits with no message.
        ImpactedAreaID = DBID.Text
        If Not IsNumeric(ImpactedAreaID) Then GoTo PROC_EXIT
        If Trim(CStr(Session("RecordLockChangeImpactedAreaID"))) <> Trim(ImpactedAreaID) Then GoTo PROC_EXIT
        ImpactedAreaID = Trim(CStr(Session("RecordLockChangeImpactedAreaID")))

        BizObject = CreateObject("EasyAccess.biz")
        ' The row filter is built as text from the locked ID, together with the login type, login
        ' ID and session ID, which the business object receives for its own use; the Boolean
        ' result is not checked.
        intResult = BizObject.EADelete("ImpactedArea", "ImpactedAreaID= " & ImpactedAreaID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        BizObject = Nothing

        ' After the delete, cached data and the form are cleared so that no stale ID stays behind
        ' to be saved or deleted again.
        ClearDirtyData()
        ClearFields()
        Session.Remove("RecordLockChangeImpactedAreaID")
        Response.Redirect("ChangeImpactedAreas.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Response.Redirect ends the request by raising ThreadAbortException, so that case is
        ' excluded here and only real errors reach the user; quotes become apostrophes and line
        ' breaks become spaces so the text stays a valid one-line VBScript string.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & _
            "MsgBox  " & Chr(34) & " " & Replace(Replace(Replace(Err.Description, Chr(34), "'"), vbCr, " "), vbLf, " ") & " " & Chr(34) & ", vbCritical, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
        If Session("Tracing") = "True" Then
            Call LogError("Biz.ChangeImpactedAreas.Yes_Click", Err.Description, Err.Number)
            Resume PROC_EXIT
        Else
            Resume PROC_EXIT
        End If
    End Sub
    ''' <summary>
    ''' Cancels the confirmation: Yes and No are disabled and the Delete button gets back its
    ''' localized label and enabled state.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        On Error GoTo PROC_ERR


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Yes.Enabled = False
        No.Enabled = False
        DeleteImpactedArea.Text = Application("Item")(Session("Language") & " Delete")
        DeleteImpactedArea.Enabled = True

PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Session("Tracing") = "True" Then
            Call LogError("Biz.ChangeImpactedAreas.No_Click", Err.Description, Err.Number)
            Resume PROC_EXIT
        Else
            Resume PROC_EXIT
        End If
    End Sub

    Private Sub SaveImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveImpactedArea.Click
        On Error GoTo PROC_ERR


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' At least one identification dropdown must have a non-blank selection; when all five are
        ' blank, the save stops with an informational MsgBox.
        If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ImpactedAreaSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" And Trim(Department.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & _
                "MsgBox  " & Chr(34) & " " & Application("Item")(Session("Language") & " Please select at least one Item in the Identification section.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            GoTo PROC_EXIT
        End If

        Dim strNotificationScope
        Dim strFilter
        Dim strToday As String
        Dim Recordset As New ADODB.Recordset
        ' Each element holds one "column = 'value'" clause, with single quotes doubled so values
        ' stay inside their literals. Slots 0 to 12 are used, and any slot the code does not set
        ' stays Nothing.
        Dim aryNames(255) 'Array containing field names for insert
        Dim BizObject
        Dim DBIDType
        Dim refNumber
        Dim NewRecord
        Dim SelectStatement
        Dim LoginID As String
        Dim ImpactedAreaID
        Dim intResult As Boolean

        aryNames(0) = "EAModule = 'Change'"
        ' The record is linked to its parent through the fixed module name "Change" and the change
        ' ID held under the session lock key.
        aryNames(1) = "EAModuleID = '" & Replace(Session("RecordLockChangeID"), "'", "''") & "'"

        If Not (IsNothing(Company.SelectedItem)) Then
            ' A dropdown entry whose text is a single space stands for "no selection" and is
            ' stored as an empty string rather than as a space.
            If Company.SelectedItem.Text <> " " Then
                aryNames(2) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(2) = "Company = ''"
            End If
        End If

        If Not (IsNothing(BusinessUnit.SelectedItem)) Then
            If BusinessUnit.SelectedItem.Text <> " " Then
                aryNames(3) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(3) = "BusinessUnit = ''"
            End If
        End If

        If Not (IsNothing(ImpactedAreaSite.SelectedItem)) Then
            If ImpactedAreaSite.SelectedItem.Text <> " " Then
                aryNames(4) = "Site = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(4) = "Site = ''"
            End If
        End If

        If Not (IsNothing(Organization.SelectedItem)) Then
            If Organization.SelectedItem.Text <> " " Then
                aryNames(5) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(5) = "Organization = ''"
            End If
        End If

        If Not (IsNothing(Department.SelectedItem)) Then
            If Department.SelectedItem.Text <> " " Then
                aryNames(6) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(6) = "Department = ''"
            End If
        End If

        If Not (IsNothing(Status.SelectedItem)) Then
            If Status.SelectedItem.Text <> " " Then
                aryNames(7) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                aryNames(7) = "Status = ''"
            End If
        End If

        If Not (IsNothing(Description.Text)) Then
            aryNames(8) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            aryNames(8) = "Description = ''"
        End If

        ' An empty DBID means a new record, so submitter and creation fields are filled as well;
        ' updates only refresh LastModifiedBy and LastModifiedDate, leaving slots 9 and 12 unset.
        If DBID.Text = "" Then
            aryNames(9) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aryNames(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            If Trim(Now()).Length <> 0 And IsDate(Now()) Then
                strToday = ""
                ' The timestamp is built without zero padding, so for example month 3, day 7,
                ' 8:05:09 becomes "-3-7 8:5:9" after the year.
                strToday = DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & " " & DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second
                aryNames(11) = "LastModifiedDate = '" & Trim(strToday) & "'"
                aryNames(12) = "CreateDate = '" & Trim(strToday) & "'"
            End If
        Else
            strToday = ""
            strToday = DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & " " & DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second
            aryNames(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aryNames(11) = "LastModifiedDate = '" & Trim(strToday) & "'"
        End If

        If Trim(DBID.Text) = "" Then
            BizObject = CreateObject("EasyAccess.biz")
            ' The insert returns the new record's ID; it is shown in DBID, used in the heading
            ' label, and stored as the lock key so a later save on this page updates instead of
            ' inserting again.
            NewRecord = BizObject.EASave("ImpactedArea", "ImpactedAreaID", aryNames, Session("LoginType"), Session("LoginID"), Session.SessionID)
            BizObject = Nothing
            DBID.Text = NewRecord
            ImpactedAreasLabel.Text = Application("Item")(Session("Language") & " Impacted Area") & " " & NewRecord & " " & Application("Item")(Session("Language") & " for Change") & " " & Session("RecordLockChangeID")
            Session.Add("RecordLockChangeImpactedAreaID", NewRecord)
        Else
            ' The update is aimed at the ID under the session lock key, not at the DBID textbox.
            SelectStatement = "ImpactedAreaID = " & Session("RecordLockChangeImpactedAreaID")
            LoginID = Session("LoginID")
            ImpactedAreaID = Session("RecordLockChangeImpactedAreaID")
            BizObject = CreateObject("EasyAccess.biz")
            NewRecord = BizObject.EAUpdate(ImpactedAreaID, "ImpactedArea", SelectStatement, LoginID, aryNames, Session("LoginType"), Session("LoginID"), Session.SessionID)
            BizObject = Nothing
            ImpactedAreasLabel.Text = Application("Item")(Session("Language") & " Impacted Area") & " " & DBID.Text & " " & Application("Item")(Session("Language") & " for Change") & " " & Session("RecordLockChangeID")
        End If

        ' Once a record exists the save button reads "Modify" and delete becomes available,
        ' although the redirect that follows reloads the page.
        SaveImpactedArea.Text = Application("Item")(Session("Language") & " Modify")

        DeleteImpactedArea.Enabled = True
        BindData()
        Response.Redirect("ChangeImpactedAreas.aspx")
PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & _
            "MsgBox  " & Chr(34) & " " & Replace(Replace(Replace(Err.Description, Chr(34), "'"), vbCr, " "), vbLf, " ") & " " & Chr(34) & ", vbCritical, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
        If Session("Tracing") = "True" Then
            Call LogError("Biz.ChangeImpactedAreas.SaveImpactedArea_Click", Err.Description, Err.Number)
            Resume PROC_EXIT
        Else
            Resume PROC_EXIT
        End If
    End Sub
End Class
