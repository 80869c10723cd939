Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Web.Util
Imports System.Math
Imports FreeTextBoxControls
Imports System.Reflection
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the save button in a fixed order: it checks the session and permissions, validates
    ''' the form, and builds Items, an array of "Column = value" fragments with a fixed slot for
    ''' each column. It then creates or updates the record and runs the follow-up checks that need
    ''' the incident ID. Finally it switches the page to modify mode, refreshes the session keys
    ''' other pages read, and redirects. Any early Exit Sub leaves the page as posted, with a
    ''' message script in ErrorMessage.
    ''' </summary>
    Private Sub SaveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIncident.Click

        ' When Tracing is "False", any runtime error jumps to NextStep, which shows a generic
        ' message. With any other value, or no value, errors are raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo NextStep
        End If

        ' Stops the save if the incident on the page is not the one the session holds the lock key
        ' for. On a new incident the text is empty, and a missing session value compares equal to
        ' an empty string in a late-bound comparison, so a fresh session passes.
        If IncidentID.Text <> Session("RecordLockIncidentID") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Your session variables have changed. Please log out of all your .Biz browser sessions. To have multiple sessions running, you must use the File->New Session from an existing browser. Opening up another from your start menu will not work. Please contact support for further training."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Response.Redirect ends the request by throwing ThreadAbortException. The handler at
        ' NextStep excludes that exception so it does not show an error.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim LoginID As String
        Dim myCaller As String
        Dim CanOpen As Boolean
        Dim isNew As Object
        Dim CategoryCheckCloseToSave As Object
        Dim myIncidentID As VariantType
        Dim Items() As Object
        Dim StatusObject As Object
        Dim Check As Object
        Dim UpdateObject As Object
        Dim CallBackEnabled As Boolean
        Dim myIncidentKey As Object
        Dim vDate As String
        Dim StatusChangeCheckCloseToSave As Boolean
        Dim OutageDuration As Double
        Dim OutageEndDate As DateTime
        Dim CalcSLA As String
        Dim OutageStartDate As DateTime
        Dim outageBizObject As Object
        Dim IncidentDBID As VariantType
        Dim LoggedInUser As String
        Dim Assigned As String
        Dim AssignedGroup As String

        ' Check permissions to create
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") Then
            ' Each message is looked up in Application state under a key made of the session
            ' language, a space and the English text, so a translation must be stored under that
            ' exact key.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create an Incident.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Index 255 gives 256 slots, 0 to 255. Each column has a fixed slot, some slots are never
        ' filled (29, 34 to 36), and any slot not assigned below stays Nothing.
        ReDim Items(255)
        ' The required-field checks run in order and the first failure wins, so only one message
        ' shows per click and focus moves to that field.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the First Name of the Contact.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(FirstName)
            Exit Sub
        End If

        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Last Name of the Contact.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(LastName)
            Exit Sub
        End If

        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Phone Number of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(EMail.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the E-Mail of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EMail)
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If

        If IsNothing(Priority.SelectedItem) OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Priority.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Priority)
            Exit Sub
        End If

        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter a Summary.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        ' Start Date may be blank, since a blank one is defaulted later, but text that is present
        ' must parse as a date.
        If StartDate.Text <> "" Then
            If Not IsDate(StartDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(StartDate)
                Exit Sub
            End If
        End If

        ' Rejects a Sequence that is not empty and not numeric. An empty Sequence passes here and
        ' is saved as NULL later.
        If IsNumeric(Sequence.Text) = False And Trim((Sequence.Text = "") = False) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not in the correct format. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        ' IsNumeric accepts values such as "3.5" or "1,000", so separators are rejected here to
        ' keep Sequence a whole number.
        If InStr(Sequence.Text, ".") > 0 Or InStr(Sequence.Text, ",") > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        ' Check that the Start Date comes before the Assigned Date
        If Not IsNothing(StartDate.Text) = True And Not IsNothing(AssignedDate.Text) = True And AssignedDate.Text <> "" And StartDate.Text <> "" Then
            ' DateDiff in seconds is negative when the assigned time is earlier. For example, a
            ' start of 10:00:00 and an assigned time of 09:59:00 give -60, so the save is refused.
            If DateDiff("s", StartDate.Text, AssignedDate.Text) < 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is after the Assigned Date. Please correct.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(StartDate)
                Exit Sub
            End If
        End If

        ' check that we have a category if it is forced
        CategoryCheckCloseToSave = Session("ForceCategorization")
        ' Categorization is only mandatory when the session setting is exactly "Enabled".
        If CategoryCheckCloseToSave = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must select a Categorization in order to save an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' check that the incident status transition is valid
        If Not IsNothing(Session("OriginalIncidentStatus")) = True Or IncidentID.Text = "" Then
            ' And binds tighter than Or here, so the transition is checked for every new incident.
            ' For an existing incident it is checked only when the selected status differs from
            ' the status it was loaded with.
            If IncidentID.Text <> "" And Trim(Session("OriginalIncidentStatus")) <> Status.SelectedItem.Text Or IncidentID.Text = "" Then
                'if we had to change the status due to permissions force save, then we don't need to check for valid status at this point.
                'if we are modifying an existing incident but it is a new status, check the transition.
                'if we are creating a new incident, check the transition.
                StatusObject = CreateObject("BizClass.NET")
                ' Because IncidentID.Text is empty for a new record, the transition is judged from
                ' no prior status in that case.
                StatusChangeCheckCloseToSave = StatusObject.CheckStatusTransition("Incident", IncidentID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                StatusObject = Nothing
                If StatusChangeCheckCloseToSave = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This is an Invalid Status Transisition. Please select another Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    SetFocus(Status)
                    Exit Sub
                End If
            End If
        End If

        ' check that we are not closing or resolving the incident without entering a resolution
        ' if we are creating a new incident or modifying an existing and changing the status to closed or resolved
        If (IsNothing(Session("IncidentResolution")) Or Trim(Session("IncidentResolution")) = "") And (Status.SelectedItem.Text = Application(Session("Language") & " Closed") Or Status.SelectedItem.Text = Application(Session("Language") & " Resolved")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " If the Status is Closed or Resolved, then you must enter a Resolution on the Resolution tab.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' check that we have a contact.
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            ' With no contact picked, the name typed on the form becomes the ContactID. For
            ' example, "Ann" and "O'Neil" give ContactID = 'Ann O''Neil'.
            Items(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            Items(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If

        ' Text values are wrapped in single quotes, and each embedded quote is doubled so it stays
        ' inside the literal.
        Items(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        Items(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        Items(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        Items(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Items(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        Items(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"

        If Not IsNothing(Priority.SelectedItem) = True Then
            ' Priority is written without quotes, as a number taken straight from the item value.
            If (Trim(Priority.SelectedItem.Value) <> "") Then Items(7) = "Priority = " & Priority.SelectedItem.Value
        End If

        If Not IsNothing(Impact.SelectedItem) = True Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                Items(8) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
            Else
                ' A blank Impact, Urgency or ServiceType is stored as Null. The Product, Version,
                ' Platform and DB lists below store an empty string instead.
                Items(8) = "Impact = Null"
            End If
        End If

        If Not IsNothing(Urgency.SelectedItem) = True Then
            If Trim(Urgency.SelectedItem.Text) <> "" Then
                Items(9) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
            Else
                Items(9) = "Urgency = Null"
            End If
        End If

        If Not IsNothing(ServiceType.SelectedItem) = True Then
            If Trim(ServiceType.SelectedItem.Text) <> "" Then
                Items(10) = "ServiceType = '" & Replace(ServiceType.SelectedItem.Text, "'", "''") & "'"
            Else
                Items(10) = "ServiceType = Null"
            End If
        End If

        If Not IsNothing(Status.SelectedItem) = True Then Items(11) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"

        If Not IsNothing(BusinessUnit.SelectedItem) = True Then Items(12) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(SiteDropDownList.SelectedItem) = True Then Items(13) = "Site = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(Organization.SelectedItem) = True Then Items(14) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(Department.SelectedItem) = True Then Items(15) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(Manager.SelectedItem) = True Then Items(16) = "Manager = '" & Replace(Manager.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(VendorSLA.SelectedItem) = True Then Items(17) = "VendorSLA = '" & Replace(VendorSLA.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(StatusReason.SelectedItem) = True Then Items(18) = "StatusReason = '" & Replace(StatusReason.SelectedItem.Text, "'", "''") & "'"

        If Not IsNothing(SLA.SelectedItem) = True Then
            Items(19) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            ' With no SLA selected, the record gets "Default SLA", and that entry is also added to
            ' the drop-down list for later postbacks.
            Items(19) = "SLAName = 'Default SLA'"
            SLA.Items.Add("Default SLA")
        End If

        If Not IsNothing(Product.SelectedItem) = True Then
            ' An item whose value is a single space is the list's blank choice and is saved as an
            ' empty string.
            If Product.SelectedItem.Value <> " " Then
                Items(20) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                Items(20) = "Product = ''"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) = True Then
            If Version.SelectedItem.Value <> " " Then
                Items(21) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                Items(21) = "Version = ''"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) = True Then
            If Platform.SelectedItem.Value <> " " Then
                Items(22) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                Items(22) = "Platform = ''"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) = True Then
            If Database.SelectedItem.Value <> " " Then
                Items(23) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                Items(23) = "DB = ''"
            End If
        End If

        Items(24) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        Items(25) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        Items(26) = "VendorPhone = '" & Replace(VendorPhone.Text, "'", "''") & "'"
        Items(27) = "VendorEmail = '" & Replace(VendorEmail.Text, "'", "''") & "'"
        Items(28) = "VendorContact = '" & Replace(VendorContact.SelectedItem.Text, "'", "''") & "'"
        Items(30) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"
        Items(31) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"

        If Not IsNothing(AssignedTo.SelectedItem) = True Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                Items(32) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                Items(32) = "AssignedTo = ''"
            End If
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) = True Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                Items(33) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                Items(33) = "AssignedToGroup = ''"
            End If
        End If

        If Not IsNothing(AssetDropDownList.SelectedItem) = True Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                Items(37) = "IncidentAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                Items(37) = "IncidentAssetID = ''"
            End If
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) = True Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                Items(38) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                Items(38) = "CompanyName = ''"
            End If
        Else
            ' CompanyName is always written, even when the list has no selection, so an earlier
            ' value is cleared.
            Items(38) = "CompanyName = ''"
        End If

        If Not Trim(Sequence.Text) = "" And IsNothing(Sequence) = False Then
            ' Sequence is written unquoted. The checks above leave it either empty, which gives
            ' NULL, or digits only.
            Items(39) = "Sequence = " & Replace(Sequence.Text, "'", "''")
        Else
            Items(39) = "Sequence = NULL"
        End If

        If Not Trim(AssignedDate.Text).Length = 0 And IsDate(AssignedDate.Text) Then
            vDate = ""
            ' Dates are built as year-month-day hour:minute:second without zero padding. For
            ' example, month 3, day 5 at 9:07:03 becomes "...-3-5 9:7:3".
            vDate = Year(CDate(AssignedDate.Text)) & "-" & Month(CDate(AssignedDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(AssignedDate.Text)) & " " & Hour(CDate(AssignedDate.Text)) & ":" & Minute(CDate(AssignedDate.Text)) & ":" & Second(CDate(AssignedDate.Text))
            Items(40) = "AssignedDate = '" & Trim(vDate) & "'"
        Else
            Items(40) = "AssignedDate = NULL"
        End If

        If Not Trim(StartDate.Text).Length = 0 And IsDate(StartDate.Text) Then
            vDate = ""
            vDate = Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(StartDate.Text)) & " " & Hour(CDate(StartDate.Text)) & ":" & Minute(CDate(StartDate.Text)) & ":" & Second(CDate(StartDate.Text))
            Items(41) = "StartDate = '" & Trim(vDate) & "'"
        Else
            ' A blank start date is set to the current time and written back to the textbox. The
            ' outage calculation and the later postbacks then use the same value.
            StartDate.Text = Now
            Items(41) = "StartDate = '" & Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(StartDate.Text)) & " " & Hour(CDate(StartDate.Text)) & ":" & Minute(CDate(StartDate.Text)) & ":" & Second(CDate(StartDate.Text)) & "'"
        End If

        ' if the status of the incident is Closed/Resolved and we have not set a resoultion date, 
        ' set the resolution date to the current date, otherwise set to null. 
        If Status.SelectedItem.Text = "Closed" Or Status.SelectedItem.Text = "Resolved" Then
            ' This check compares the item text with the literal words Closed and Resolved. It
            ' fills a blank resolution date with the current time before that date is formatted
            ' below.
            If Trim(ResolutionDate.Text) = "" Then
                ResolutionDate.Text = Now
            End If
        End If

        If Not Trim(ResolutionDate.Text).Length = 0 And IsDate(ResolutionDate.Text) Then
            vDate = "" : vDate = Year(CDate(ResolutionDate.Text)) & "-" & Month(CDate(ResolutionDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(ResolutionDate.Text)) & " " & Hour(CDate(ResolutionDate.Text)) & ":" & Minute(CDate(ResolutionDate.Text)) & ":" & Second(CDate(ResolutionDate.Text))
            Items(42) = "ResolutionDate = '" & Trim(vDate) & "'"
        Else
            Items(42) = "ResolutionDate = NULL"
        End If

        If Not IsNothing(Session("IncidentResolution")) Then
            ' The resolution summary is written only when the session holds one. Otherwise slot 49
            ' stays Nothing.
            Items(49) = "ResolutionSummary = '" & Replace(Session("IncidentResolution"), "'", "''") & "'"
        End If

        'Added the date check to fix 902730
        If Status.SelectedItem.Value = "Closed" Or Status.SelectedItem.Value = "Resolved" Then
            ' The outage is only calculated when both ends of the interval are known, using the
            ' start date and the resolution date set above.
            If StartDate.Text <> "" And Not IsNothing(StartDate.Text) And ResolutionDate.Text <> "" And Not IsNothing(ResolutionDate.Text) Then
                OutageStartDate = StartDate.Text
                OutageEndDate = ResolutionDate.Text
                CalcSLA = SLA.SelectedItem.Value
                ' A single-space SLA value is the blank choice, so the calculation falls back to
                ' the default SLA.
                If (CalcSLA = " ") Then CalcSLA = "Default SLA"
                outageBizObject = CreateObject("EasyAccess.biz")
                OutageDuration = outageBizObject.CalculateOutage(OutageStartDate, OutageEndDate, CalcSLA)
                outageBizObject = Nothing
                ' The value returned by CalculateOutage is divided by 60 for display. For example,
                ' 90 becomes 1.5.
                Duration.Text = OutageDuration / 60
                ' Under a culture that writes 1.5 as "1,5", the comma is replaced so the unquoted
                ' number reads as 1.5 in the fragment.
                Items(43) = "CallDuration = " & Replace(Duration.Text, ",", ".")
            End If
        End If

        Items(44) = "VendorName = '" & Replace(Vendor.SelectedItem.Text, "'", "''") & "'"
        Submitter.Text = Session("LoginID")
        LoginID = Session("LoginID")

        ' save the incident
        If IncidentID.Text = "" Then

            ' contact tracking code
            Dim dtNow As Date = Now
            ' dtNow is read once, so CreateDate and LastModifiedDate carry the same time.
            If Trim(Now).Length <> 0 And IsDate(Now) Then
                vDate = ""
                vDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                Items(45) = "CreateDate = '" & Trim(vDate) & "'"
            End If
            vDate = "" : vDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

            Items(46) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Items(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Items(48) = "LastModifiedDate = '" & Trim(vDate) & "'"

            ' save the new record
            StatusObject = CreateObject("BizClass.NET")
            ' EASave receives the whole Items array and returns the new incident ID. The value -1
            ' is treated below as an expired license.
            isNew = StatusObject.EASave("Incident", "IncidentID", Items, Session("LoginType"), Session("LoginID"), Session.SessionID)
            StatusObject = Nothing

            ' The new ID goes into the form, the label and both lock keys. The follow-up checks,
            ' and the guard at the top of the next save, then refer to this record.
            IncidentID.Text = isNew
            IncidentLabel.Text = Application(Session("Language") & " Incident") & " " & isNew
            Session.Add("RecordLockIncidentIDTryAndGetLock", isNew)
            Session.Add("RecordLockIncidentID", isNew)

        Else

            ' contact tracking code
            Dim dtNow As Date = Now
            vDate = "" : vDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Items(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Items(48) = "LastModifiedDate = '" & Trim(vDate) & "'"

            ' edit an existing record
            myIncidentKey = "IncidentID = " & IncidentID.Text
            ' The incident ID from the form is the default. It is replaced by the session's lock
            ' ID when that ID is numeric.
            IncidentDBID = IncidentID.Text

            If Not IsNothing(Session("RecordLockIncidentID")) Then
                If IsNumeric(Session("RecordLockIncidentID")) Then
                    IncidentDBID = Session("RecordLockIncidentID")
                    'We first want to check that we have a Record Lock on the Incident.  We must check this first due to some vbScripts that need to have the lock.
                    StatusObject = CreateObject("BizClass.NET")
                    ' checkRecordLock returns the login that holds the lock on this incident. It
                    ' is compared with the current login to decide whether this user may save.
                    LoggedInUser = StatusObject.checkRecordLock(IncidentDBID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    StatusObject = Nothing
                    If LoggedInUser <> Session("LoginID") Then
                        ' Response.Write puts the script into the response stream, not into
                        ' ErrorMessage like the other messages.
                        Response.Write("<script language=""vbscript"">MsgBox(""The record is currently locked by " & LoggedInUser & ". You will not be able to make changes to this Incident."")</script>")
                        Session.Remove("RecordLockIncidentID")
                        Session.Add("RecordLockIncidentID", IncidentDBID)
                        LockIncident()
                    Else
                        StatusObject = CreateObject("BizClass.NET")
                        'The lock is placed temporarily in order to save the record.  Later the precious lock is placed back into the database rather then expiring the lock.
                        isNew = StatusObject.deleteRecordLock(IncidentDBID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        StatusObject = Nothing
                        StatusObject = CreateObject("BizClass.NET")
                        isNew = StatusObject.getRecordLock(IncidentDBID, Replace(Session("LoginID"), "'", "''"), "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        StatusObject = Nothing
                    End If
                End If
            End If

            UpdateObject = CreateObject("BizClass.NET")
            ' The update result also lands in isNew, so an expired license is caught by the same
            ' -1 test as on create.
            isNew = UpdateObject.EAUpdate(IncidentDBID, "Incident", myIncidentKey, LoginID, Items, Session("LoginType"), Session("LoginID"), Session.SessionID)
            UpdateObject = Nothing

        End If

        'Added for 892278
        Application.Lock()
        Application("IncidentDBTimestamp") = Now
        ' Request("...") searches the query string, form, cookies and server variables, so this
        ' usually picks up the session cookie.
        Application("IncidentSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        ' The record has already been written by this point. Exiting here only skips the
        ' assignment and SLA checks, the page update and the redirect.
        If isNew = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your Current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'set the pointer so it is easier to find the record in the incident table
        myIncidentID = IncidentID.Text
        myCaller = Session("LoginID")

        ' do the assignment code here
        ' assign the parent record to the assigned to agent or if the SLA has breached.
        ' assign the parent record if the Assigned To field is blank and the
        ' agent assignments code is enabled.
        If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then
            If Not IsNothing(AssignedToGroup.SelectedItem) = True Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    AssignedGroup = AssignedToGroup.SelectedItem.Text
                Else
                    AssignedGroup = ""
                End If
            Else
                AssignedGroup = ""
            End If

            Check = CreateObject("BizClass.NET")
            Assigned = Check.AssignToAgent("Incident", myIncidentID, AssignedGroup, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Check = Nothing

        End If

        ' AGENT ASSIGNMENT CODE
        If Session("AgentAssignments") = "Enabled" Then
            ' the agent must be an IT analyst and must not be on vacation to receive the parent record.
            ' if the agent does not meet the requirements, then Assign regroup will be assigned.
            ' a description will be set in audit indicating the assignment information.
            Check = CreateObject("BizClass.NET")
            ' When agent assignments are enabled, this runs on every save, whether or not the
            ' automatic assignment above ran.
            CanOpen = Check.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            Check = Nothing
        End If

        ' If SLA is breached the Manager has
        ' to receive this record.
        Check = CreateObject("EasyAccess.biz")
        ' Each follow-up call creates its own COM object and releases it straight away, and each
        ' needs the saved incident ID.
        CallBackEnabled = Check.CheckNotificationCriteria(myIncidentID, myCaller, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Check = Nothing

        ' checks to see if the incident has a valid SLA
        Check = CreateObject("BizClass.NET")
        ' isNew is reused for these return values, so the save result is no longer held after the
        ' -1 check above.
        isNew = Check.checkSLA(myIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Check = Nothing

        ' check pre defined approvals for the incident
        Check = CreateObject("EasyAccess.biz")
        isNew = Check.checkPreDefinedApprovals(myIncidentID, "Incident", myCaller, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Check = Nothing

        ' check predefined tasks
        Check = CreateObject("EasyAccess.biz")
        isNew = Check.checkPreDefinedTasks(myIncidentID, "Incident", myCaller, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Check = Nothing

        ' update the html to reflect the assigned status.
        SaveIncident.Text = Application(Session("Language") & " Modify Incident")
        DeleteIncident.Enabled = True
        CreateProblem.Enabled = True
        CreateChange.Enabled = True
        RelateToProblem.Enabled = True
        PrintIncident.Enabled = True
        Worklogs.Enabled = True
        IncidentAssociations.Enabled = True
        Attach.Enabled = True
        Audit.Enabled = True

        ' The contact is saved locally only when contacts do not come from the directory lookup.
        If Session("ContactViaLDAP") = "Disabled" Then
            AutoSaveContact()
        End If

        ClearDirtyData()

        ' Save Session variables needed by other pages in the session object for safe keeping
        Session.Remove("IncidentWorklogDate")
        Session.Add("IncidentWorklogDate", ResolutionDate.Text)

        Session.Remove("IncidentProblemDuration")
        Session.Add("IncidentProblemDuration", Duration.Text)

        Session.Remove("RecordLockIncidentID")
        Session.Add("RecordLockIncidentID", IncidentID.Text)

        Session.Remove("RecordLockIncidentIDTryAndGetLock")
        Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentID.Text)

        ' The redirect reloads the page from the saved record. Its ThreadAbortException reaches
        ' NextStep only when the error handler is active.
        Response.Redirect("Incident.aspx")

NextStep:
        ' Reached only by a jump from an error. A ThreadAbortException from a redirect is filtered
        ' out so a successful save does not show the failure message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Incident could not be saved completely. Please check the record and try again."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub
End Class
