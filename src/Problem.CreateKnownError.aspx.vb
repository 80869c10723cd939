Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.DBNull
Imports System.Threading
Imports System.Web


Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Uses a two-state button like the knowledgebase handler. When the caption is the translated
    ''' "Create Known Error", it validates the form, saves a KnownError row, links it to the locked
    ''' problem, and runs notification and SLA checks. With any other caption, it saves pending data
    ''' and opens KnownError.aspx.
    ''' </summary>
    Private Sub CreateKnownError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateKnownError.Click
        ' Errors jump to PROC_ERR only when Tracing is exactly "False". Otherwise they propagate.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim lngReturnValue As Object
        Dim strLookupValue
        Dim strNotifyLoginID As String
        Dim bContinue As Boolean

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Any caption other than the translated "Create Known Error" means an error was already
        ' created, so the handler navigates instead of saving again.
        If CreateKnownError.Text <> Application.Item(Session("Language") & " Create Known Error") Then
            SaveDirtyData()
            Dim bizHelper As bizClass = New bizClass
            bizHelper.ClearKnownErrorDirtyData()
            bizHelper = Nothing

            'Force the ReleaseProblemRecordLock routine below to remove the record lock based upon the KnownErrorID used as the ProblemID:
            Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
            ' KnownError.aspx receives the stored KnownErrorID through this session item.
            Session.Add("RecordLockKnownErrorIDTryAndGetLock", Session("ProblemKnownErrorID"))

            ' Response.Redirect ends the request, so nothing below runs on this path.
            Response.Redirect("KnownError.aspx")
        End If

        'Check to make sure logged in user has permission to create a Problem.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Known Error.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each filled slot holds one "Column = value" fragment for EASave. The index only fixes
        ' the order. Slots 9, 10, 16 and 21 to 23 are never assigned.
        Dim strSQLString(255)
        Dim myDate As Date
        Dim strDate As String
        Dim objconn As ADODB.Recordset = New ADODB.RecordsetClass
        Dim strLoginID As String

        ' The checks run in order, and each exits on its first failure after focusing the
        ' offending control, so only one message shows per click.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the First Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(FirstName)
            Exit Sub
        End If

        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Last Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(LastName)
            Exit Sub
        End If

        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Phone Number of the Contact.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If


        ' OrElse short-circuits, so an empty Priority list reports the message instead of throwing
        ' on SelectedItem.
        If IsNothing(Priority.SelectedItem) OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Priority.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Priority)
            Exit Sub
        End If

        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter a Summary.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        ' Non-blank, non-numeric text fails this check. Blank text passes and is written as NULL
        ' further down.
        If Not IsNumeric(Sequence.Text) And Trim((Sequence.Text <> "")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Sequence is not the correct format. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        ' A categorization is required only when ForceCategorizations is "Enabled", and only
        ' Product (Tier1) is checked.
        If (Session("ForceCategorizations") = "Enabled") Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save a Problem.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' With no existing contact selected, ContactID is built from the first and last names.
        ' Each name is trimmed after its quotes are doubled, so "A " and " B" become 'A B'.
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            strSQLString(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            strSQLString(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If

        strSQLString(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        strSQLString(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        strSQLString(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        strSQLString(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        strSQLString(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        strSQLString(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        If Not IsNothing(Priority.SelectedItem) Then
            If Not Trim(Priority.SelectedItem.Text) = "" Then
                ' Priority is spliced unquoted, so its text is written as a numeric literal.
                strSQLString(7) = "Priority = " & Priority.SelectedItem.Text
            End If
        End If

        If IsNothing(Status.SelectedItem) = False Then
            If Not Trim(Status.SelectedItem.Text) = "" Then
                strSQLString(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        If IsNothing(Product.SelectedItem) = False Then
            ' An item whose Value is a single space is the blank choice, and it is stored as an
            ' empty string. Tiers 2 to 4 follow the same rule.
            If Not Product.SelectedItem.Value = " " Then
                strSQLString(11) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                strSQLString(11) = "Tier1 = ''"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            If Not Version.SelectedItem.Value = " " Then
                strSQLString(12) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                strSQLString(12) = "Tier2 = ''"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Not Platform.SelectedItem.Value = " " Then
                strSQLString(13) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                strSQLString(13) = "Tier3 = ''"
            End If
        End If
        If Not IsNothing(Database.SelectedItem) Then
            If Not Database.SelectedItem.Value = " " Then
                strSQLString(14) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                strSQLString(14) = "Tier4 = ''"
            End If
        End If

        strSQLString(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        strSQLString(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        strSQLString(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        If IsNothing(AssignedTo.SelectedItem) = False Then
            If Not Trim(AssignedTo.SelectedItem.Text) = "" Then
                strSQLString(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(19) = "AssignedTo = ''"
            End If
        End If

        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            If Not Trim(AssignedToGroup.SelectedItem.Text) = "" Then
                strSQLString(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(20) = "AssignedToGroup = ''"
            End If
        End If

        ' When the form shows a problem ID, the known error keeps that problem's submitter.
        ' Otherwise the current login is recorded.
        If Not ProblemID.Text = "" And IsNothing(ProblemID) = False Then
            strSQLString(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
        Else
            strSQLString(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If


        If IsNothing(AssetDropDownList.SelectedItem) = False Then
            If Not Trim(AssetDropDownList.SelectedItem.Text) = "" Then
                ' The check reads the asset's Text, but the stored value is its Value.
                strSQLString(25) = "KnownErrorAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                strSQLString(25) = "KnownErrorAssetID = ''"
            End If

        End If

        ' CompanyName always gets a fragment. It is blank when the list has no selection or the
        ' selection is blank.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                strSQLString(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(26) = "CompanyName = ''"
            End If
        Else
            strSQLString(26) = "CompanyName = ''"
        End If

        ' A blank Sequence becomes SQL NULL. Otherwise the text is spliced unquoted as a number.
        If Trim(Sequence.Text) = "" Or IsNothing(Sequence) Then
            strSQLString(27) = "Sequence = NULL"
        Else
            strSQLString(27) = "Sequence = " & Replace(Sequence.Text, "'", "''")
        End If

        strSQLString(28) = "VendorName = '" & Replace(VendorName.Text, "'", "''") & "'"
        strSQLString(29) = "VendorPhone = '" & Replace(VendorPhone.Text, "'", "''") & "'"
        strSQLString(30) = "VendorEmail = '" & Replace(VendorEmail.Text, "'", "''") & "'"
        strSQLString(31) = "VendorContact = '" & Replace(VendorContact.Text, "'", "''") & "'"
        strSQLString(32) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"
        If IsNothing(VendorSLA.SelectedItem) = False Then
            strSQLString(33) = "VendorSLA = '" & Replace(VendorSLA.SelectedItem.Text, "'", "''") & "'"
        End If

        ' An empty or unparseable AssignedDate becomes NULL. A valid one is rewritten in the same
        ' unpadded year-month-day hour:minute:second form used for CreateDate.
        If AssignedDate.Text = "" Or IsDate(AssignedDate.Text) = False Then
            strSQLString(34) = "AssignedDate  = NULL"
        Else
            myDate = AssignedDate.Text
            strDate = Year(myDate) & "-" & Month(myDate) & "-" & Microsoft.VisualBasic.Day(myDate) & " " & Hour(myDate) & ":" & Minute(myDate) & ":" & Second(myDate)
            strSQLString(34) = "AssignedDate = '" & Replace(strDate, "'", "''") & "'"
        End If

        If IsNothing(Impact.SelectedItem) = False Then
            If Not Trim(Impact.SelectedItem.Text) = "" Then
                strSQLString(35) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
            Else
                ' A blank Impact is stored as Null rather than an empty string, unlike the tiers.
                ' Urgency does the same.
                strSQLString(35) = "Impact = Null"
            End If
        End If
        If IsNothing(Urgency.SelectedItem) = False Then
            If Not Trim(Urgency.SelectedItem.Text) = "" Then
                strSQLString(36) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(36) = "Urgency = Null"
            End If
        End If

        ' When ServerTime is "Enabled", the creation time comes from the database server instead
        ' of this web server's clock.
        If Session("ServerTime") = "Enabled" Then
            ' Read in the datetime from the SQL Server itself so user workstation's date/time doesn't messup the SLA calculations.
            myDate = GetServerTime()
        Else
            myDate = Now()
        End If
        ' The page shows the same creation time that is saved in fragment 38.
        CreateDate.Text = myDate

        ' Just in case we need it later...set the date/time in the format SQL often expects it in. Note that Version 7 or higher of SQL Server isn't as particular about the format as previous versions were.

        strDate = Year(myDate) & "-" & Month(myDate) & "-" & Microsoft.VisualBasic.Day(myDate) & " " & Hour(myDate) & ":" & Minute(myDate) & ":" & Second(myDate)
        If Session("ServerTime") = "Enabled" Then
            strSQLString(38) = "CreateDate = '" & strDate & "'"
        Else
            strSQLString(38) = "CreateDate = '" & strDate & "'"
        End If

        ' ResolutionSummary comes from the ProblemResolution session item, not from a control.
        ' When that item is absent, no fragment is added.
        If Not IsNothing(Session("ProblemResolution")) Then
            If Not Trim(Session("ProblemResolution")) = "" Then
                strSQLString(37) = "ResolutionSummary = '" & Replace(Session("ProblemResolution"), "'", "''") & "'"
            Else
                strSQLString(37) = "ResolutionSummary = Null"
            End If
        End If

        ' Submitter shows the current login on the page. Fragment 24 was already built and may
        ' still hold the problem's submitter.
        Submitter.Text = Session("LoginID")
        strLoginID = Session("LoginID")
        Dim objSecurity = CreateObject("EasyAccess.biz")


        ' The table name, key column and fragments go to EASave. Its result is treated as the new
        ' KnownErrorID, with -1 meaning an expired license.
        lngReturnValue = objSecurity.EASave("KnownError", "KnownErrorID", strSQLString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objSecurity = Nothing
        ' The caption changes before the -1 check. After any return, the next click therefore
        ' takes the navigation branch.
        CreateKnownError.Text = Application.Item(Session("Language") & " Known Error") & " " & lngReturnValue

        If lngReturnValue = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" " & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            'Set ProblemKnownErrorID with the KnownErrorID.
            Session.Remove("ProblemKnownErrorID")
            ' This stores the new ID that the navigation branch later hands to KnownError.aspx.
            Session.Add("ProblemKnownErrorID", lngReturnValue)
            ' The ID is copied because lngReturnValue is overwritten by the EASQL result on the
            ' next lines.
            strLookupValue = lngReturnValue
            strNotifyLoginID = Session("LoginID")
            objSecurity = CreateObject("EasyAccess.biz")
            ' The Problem row is chosen by RecordLockProblemID from the session, not by the
            ' ProblemID text box.
            lngReturnValue = objSecurity.EASQL("Update Problem Set KnownErrorID = " & lngReturnValue & " Where ProblemID = " & Session("RecordLockProblemID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            objSecurity = Nothing

        End If

#Region " Check for Notification "

        ' Notification and SLA checks run only after a save that did not return -1, since that
        ' path exits above. Both are keyed by the new KnownErrorID.
        Dim objNotify = CreateObject("EasyAccess.biz")
        bContinue = objNotify.CheckNotificationCriteria(strLookupValue, strNotifyLoginID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objNotify = Nothing

        objNotify = CreateObject("EasyAccess.biz")
        ' The checkSLA result overwrites lngReturnValue and is not shown to the user.
        lngReturnValue = objNotify.checkSLA(strLookupValue, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objNotify = Nothing

' The normal path ends here, before the error block.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' The error text has its double quotes doubled and its CR and LF replaced by spaces, so it
        ' fits in one VBScript string literal. ThreadAbortException from a redirect is ignored.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
#End Region


    End Sub

End Class
