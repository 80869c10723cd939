Imports System.Data.SqlClient
Imports System.Math
Imports CrystalDecisions.CrystalReports
Imports System.XML.XmlDocument


Partial Public Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the task form when the Save button is clicked. It checks the session and the
    ''' Create/Change permission, then validates the required fields, numbers and dates. Each
    ''' failure writes a client-side VBScript MsgBox into the ErrorMessage label and exits. The form
    ''' values are gathered into an array of "Column = value" SQL fragments. The task is inserted
    ''' through EASave when DBID is empty, or updated through EAUpdate otherwise, on an
    ''' EasyAccess.biz COM object. Afterwards it stamps the Application cache marker, optionally
    ''' auto-assigns an agent, and runs the notification, predefined-task and SLA checks. Finally it
    ''' sets the record-lock Session keys and redirects back to Task.aspx.
    ''' </summary>
    Private Sub SaveTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveTask.Click
        ' The handler is installed only when Session("Tracing") is the string "False". Otherwise a
        ' run-time error leaves this method as an ordinary exception and is not shown in the
        ' label.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Response.Redirect with its default arguments ends the request by raising
        ' ThreadAbortException, so nothing below runs for an expired session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim Status As Boolean
        Dim intMessageCount As Integer

        'Test Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then
            ' Every validation message uses this pattern. The English sentence, prefixed with the
            ' session language, is looked up in Application. The result is wrapped in a VBScript
            ' MsgBox that runs in the browser when the label renders, and Exit Sub stops before
            ' any data is written.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Task.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        Dim attributestring As Object()
        ' New Object(255) gives 256 slots, indices 0 to 255. Only the indices filled below carry
        ' fragments, and the rest stay Nothing.
        attributestring = New Object(255) {}
        Dim oRs1 As New ADODB.Recordset
        Dim results As Object, returnvalue As String

        ' Required fields are checked in this order, and only the first empty one is reported and
        ' focused. Trim makes a value of only spaces count as empty.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts First Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(FirstName)
            Exit Sub
        End If

        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts Last Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(LastName)
            Exit Sub
        End If

        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts Phone Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(EMail.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts E-Mail.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(EMail)
            Exit Sub
        End If


        ' Me. is needed because the local Boolean Status declared above shadows the dropdown of
        ' the same name. SelectedItem must exist, or the Text access raises.
        If Trim(Me.Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Me.Status)
            Exit Sub
        End If

        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Summary.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        If Trim(Sequence.Text) <> "" Then
            ' A period makes the sequence fail even though IsNumeric accepts decimals, so "12"
            ' passes while "12.5" is rejected.
            If InStr(Sequence.Text, ".") > 0 Or InStr(Sequence.Text, ",") Or Not IsNumeric(Sequence.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(Sequence)
                Exit Sub

            End If
        End If

        ' An empty Start Date passes. A filled one must be something IsDate can parse in the
        ' current culture.
        If Trim((StartDate.Text <> "")) Then
            If Not IsDate(StartDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a correct Date format. Please pick a date using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(StartDate)
                Exit Sub
            End If
        End If

        If Trim((CompletionDate.Text <> "")) Then
            If Not IsDate(Me.CompletionDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is not a correct Date format. Please pick a date using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(CompletionDate)
                Exit Sub
            End If
        End If

        Dim ForceCategorization As Object = Session("ForceCategorization")
        ' Only the exact string "Enabled" turns on this check. Product, the Tier1 list, must then
        ' have non-blank text.
        If ForceCategorization = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' When both dates are filled and valid, a completion earlier than the start blocks the
        ' save. Start 10:00 and completion 09:30 on the same day give a DateDiff of -30 minutes.
        If Trim((StartDate.Text <> "")) And Not (Trim(CompletionDate.Text) = "") Then
            If IsDate(Me.StartDate.Text) And IsDate(Me.CompletionDate.Text) Then
                Dim d1 As DateTime = CType(Me.StartDate.Text, DateTime)

                Dim d2 As DateTime = CType(Me.CompletionDate.Text, DateTime)
                If DateDiff(DateInterval.Minute, d1, d2) < 0 Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is before the Actual Start Date.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    SetFocus(CompletionDate)
                    Exit Sub
                End If
            End If
        End If

        ' Each fragment doubles single quotes so the text stays inside its quoted literal.
        ' ContactID writes the selected Value rather than the Text, so a restored first entry
        ' saves its Value, not the text shown.
        attributestring(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        attributestring(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        attributestring(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"

        attributestring(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        attributestring(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        attributestring(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
        attributestring(6) = "ZipCode = '" & Replace(Zip.Text, "'", "''") & "'"
        ' A blank Priority is stored as SQL NULL rather than an empty string. With no selected
        ' item, index 7 stays Nothing.
        If Not IsNothing(Priority.SelectedItem) = True Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                attributestring(7) = "Priority = '" & Replace(Priority.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(7) = "Priority = NULL"
            End If
        End If
        ' Status writes the selected Value, unlike most lists here, which write their Text.
        attributestring(8) = "Status = '" & Replace(Me.Status.SelectedItem.Value, "'", "''") & "'"

        If Not IsNothing(Product.SelectedItem) = True Then
            ' Only a text of exactly one space, the placeholder the restore step adds, becomes ''.
            ' Any other text, including several spaces, is quoted as it stands.
            If Not Product.SelectedItem.Text = " " Then
                attributestring(9) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(9) = "Tier1 = ''"
            End If
        End If
        If Not IsNothing(Version.SelectedItem) = True Then
            If Not Version.SelectedItem.Text = " " Then
                attributestring(10) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(10) = "Tier2 = ''"
            End If
        End If
        If Not IsNothing(Platform.SelectedItem) = True Then
            If Not Platform.SelectedItem.Text = " " Then
                attributestring(11) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(11) = "Tier3 = ''"
            End If
        End If
        If Not IsNothing(Database.SelectedItem) = True Then
            If Not Database.SelectedItem.Text = " " Then
                attributestring(12) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(12) = "Tier4 = ''"
            End If
        End If
        ' Summary, Phone and EMail always produce a fragment, since no SelectedItem check applies
        ' to text boxes.
        If Not Summary.Text = " " Then
            attributestring(13) = "Summary= '" & Replace(Summary.Text, "'", "''") & "'"
        Else
            attributestring(13) = "Summary = ''"
        End If
        If Not Phone.Text = " " Then
            attributestring(14) = "Phone= '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            attributestring(14) = "Phone = ''"
        End If
        If Not EMail.Text = " " Then
            attributestring(15) = "EMail= '" & Replace(EMail.Text, "'", "''") & "'"
        Else
            attributestring(15) = "EMail = ''"
        End If
        If Not IsNothing(Implementor.SelectedItem) = True Then
            If Not Implementor.SelectedItem.Text = " " Then
                attributestring(16) = "Implementor = '" & Replace(Implementor.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(16) = "Implementor = ''"
            End If
        End If
        If Not IsNothing(ImplementorGroup.SelectedItem) = True Then
            If Not ImplementorGroup.SelectedItem.Text = " " Then
                attributestring(17) = "ImplementorGroup = '" & Replace(ImplementorGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(17) = "ImplementorGroup = ''"
            End If
        End If
        If Not IsNothing(ImplementorManager.SelectedItem) = True Then
            If Not ImplementorManager.SelectedItem.Text = " " Then
                attributestring(18) = "ImplementorManager = '" & Replace(ImplementorManager.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(18) = "ImplementorManager = ''"
            End If
        End If

        Dim ImplDate As String

        ' Dates are formatted as year-month-day hour:minute:second without zero padding. Day 5 of
        ' month 3 at 14:07:09 becomes <year>-3-5 14:7:9. An empty or unparseable box gives NULL.
        If Not Trim(CompletionDate.Text).Length = 0 And IsDate(Me.CompletionDate.Text) Then

            ImplDate = ""
            ImplDate = Year(CDate(Me.CompletionDate.Text)) & "-" & Month(CDate(Me.CompletionDate.Text)) & "-" & Day(CDate(Me.CompletionDate.Text)) & " " & Hour(CDate(Me.CompletionDate.Text)) & ":" & Minute(CDate(Me.CompletionDate.Text)) & ":" & Second(CDate(Me.CompletionDate.Text))

            attributestring(20) = "CompletionDate = '" & Trim(ImplDate) & "'"
        Else
            attributestring(20) = "CompletionDate = NULL"
        End If

        If Not Trim(StartDate.Text).Length = 0 And IsDate(Me.StartDate.Text) Then
            ImplDate = ""
            ImplDate = Year(CDate(Me.StartDate.Text)) & "-" & Month(CDate(Me.StartDate.Text)) & "-" & Day(CDate(Me.StartDate.Text)) & " " & Hour(CDate(Me.StartDate.Text)) & ":" & Minute(CDate(Me.StartDate.Text)) & ":" & Second(CDate(Me.StartDate.Text))
            attributestring(21) = "StartDate = '" & Trim(ImplDate) & "'"
        Else
            attributestring(21) = "StartDate = NULL"
        End If


        If Not IsNothing(CompletionType.SelectedItem) = True Then
            If Not CompletionType.SelectedItem.Text = " " Then
                attributestring(22) = "CompletionType = '" & Replace(CompletionType.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(22) = "CompletionType = ''"
            End If
        End If

        If Not IsNothing(StatusReason.SelectedItem) = True Then
            If Not StatusReason.SelectedItem.Text = " " Then
                attributestring(23) = "StatusReason = '" & Replace(StatusReason.SelectedItem.Text, "'", "''") & "'"

            Else
                attributestring(23) = "StatusReason = ''"
            End If
        End If

        ' The change request number is written unquoted as a numeric EAModuleID. EAModule is set
        ' to 'Change' only in this branch, so the one-space placeholder gives NULL and leaves
        ' index 25 unset.
        If Not IsNothing(ChangeRequestID.SelectedItem) = True Then
            If Not ChangeRequestID.SelectedItem.Text = " " Then
                If Trim(ChangeRequestID.SelectedItem.Text) = "" Then
                    attributestring(24) = "EAModuleID = NULL"
                Else
                    attributestring(24) = "EAModuleID = " & Replace(ChangeRequestID.SelectedItem.Text, "'", "''")
                End If
                attributestring(25) = "EAModule= " & "'Change'"
            Else
                attributestring(24) = "EAModuleID = NULL"
            End If
        End If

        ' Risk and Impact turn the placeholder into NULL, while the tier and organization lists
        ' turn it into ''.
        If Not IsNothing(Risk.SelectedItem) = True Then
            If Not Risk.SelectedItem.Text = " " Then
                attributestring(26) = "Risk = '" & Replace(Risk.SelectedItem.Text, "'", "''") & "'"

            Else
                attributestring(26) = "Risk = NULL"
            End If
        End If

        If Not IsNothing(Impact.SelectedItem) = True Then
            If Not Impact.SelectedItem.Text = " " Then
                attributestring(27) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"

            Else
                attributestring(27) = "Impact = NULL"
            End If
        End If

        ' The five cascade lists (company, business unit, site, organization, department) are
        ' saved by their shown Text. Each is skipped when it has no selected item.
        If Not IsNothing(CompanyDropDownList.SelectedItem) = True Then
            If Not CompanyDropDownList.SelectedItem.Text = " " Then
                attributestring(28) = "Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"

            Else
                attributestring(28) = "Company = ''"
            End If
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) = True Then
            If Not BusinessUnit.SelectedItem.Text = " " Then
                attributestring(29) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(29) = "BusinessUnit = ''"
            End If
        End If

        If Not IsNothing(TaskSite.SelectedItem) = True Then
            If Not TaskSite.SelectedItem.Text = " " Then
                attributestring(30) = "Site = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(30) = "Site = ''"
            End If
        End If

        If Not IsNothing(Organization.SelectedItem) = True Then
            If Not Organization.SelectedItem.Text = " " Then
                attributestring(31) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(31) = "Organization = ''"
            End If
        End If

        If Not IsNothing(Department.SelectedItem) = True Then
            If Not Department.SelectedItem.Text = " " Then
                attributestring(32) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(32) = "Department = ''"
            End If
        End If

        If Not IsNothing(AssetDropDownList.SelectedItem) = True Then
            ' The asset is saved by Value, and the placeholder test compares the Value, not the
            ' Text.
            If Not AssetDropDownList.SelectedItem.Value = " " Then
                attributestring(33) = "TaskAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                attributestring(33) = "TaskAssetID = ''"
            End If
        End If

        ' Duration is recalculated only when both dates are valid. The SLA name, or "Default SLA"
        ' when the list is blank or empty, is passed to CalculateOutage. The result is divided by
        ' 60, so 90 gives 1.5. In a comma-decimal culture the box shows "1,5", and the comma is
        ' swapped for a period so the fragment reads Duration = 1.5.
        If Trim((StartDate.Text <> "")) And Not (Trim(CompletionDate.Text) = "") Then
            If IsDate(StartDate.Text) And IsDate(Me.CompletionDate.Text) Then
                Dim ActualStartDateLocal As DateTime = CType(Me.StartDate.Text, DateTime)
                Dim ActualCompletionDateLocal As DateTime = CType(Me.CompletionDate.Text, DateTime)
                Dim SLAIDLocal As String = Nothing
                If Not IsNothing(SLA.SelectedItem) = True Then
                    If Trim(SLA.SelectedItem.Text) = "" Then
                        SLAIDLocal = "Default SLA"
                    Else
                        SLAIDLocal = SLA.SelectedItem.Text
                    End If
                Else
                    SLAIDLocal = "Default SLA"
                End If
                Dim oBiz As Object = CreateObject("EasyAccess.biz")
                Dim AbsoluteHours As Double = oBiz.CalculateOutage(ActualStartDateLocal, ActualCompletionDateLocal, SLAIDLocal)
                oBiz = Nothing
                Duration.Text = AbsoluteHours / 60
                attributestring(34) = "Duration = " & Replace(Duration.Text, ",", ".")
            End If
        Else
            attributestring(34) = "Duration = NULL"
        End If


        ' The sequence is written unquoted as a number, and an empty box gives NULL.
        If Trim(Sequence.Text) <> "" Then
            If IsNumeric(Me.Sequence.Text) Then
                attributestring(35) = "Sequence= " & Replace(Sequence.Text, "'", "''")
            Else

                attributestring(35) = "Sequence= NULL"
            End If
        Else
            attributestring(35) = "Sequence = NULL"
        End If

        ' Empty DBID marks a new task. CreateDate, Submitter, LastModifiedBy and LastModifiedDate
        ' all come from the same Date.Now snapshot. On update only the LastModified pair is
        ' filled, so the creator fields are not part of the array.
        If DBID.Text = "" Then

            Dim dtNow As Date = Date.Now
            If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                ImplDate = ""
                ImplDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                attributestring(36) = "CreateDate = '" & Trim(ImplDate) & "'"
            End If

            ImplDate = ""
            ImplDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            attributestring(37) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            attributestring(38) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            attributestring(39) = "LastModifiedDate = '" & Trim(ImplDate) & "'"

        Else
            ImplDate = ""
            Dim dtNow As Date = Date.Now
            ImplDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            attributestring(38) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            attributestring(39) = "LastModifiedDate = '" & Trim(ImplDate) & "'"
        End If

        ' The SLA placeholder becomes '', and a list with no selection leaves index 40 unset.
        If Not IsNothing(SLA.SelectedItem) = True Then
            If Not SLA.SelectedItem.Text = " " Then
                attributestring(40) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            Else
                attributestring(40) = "SLA = ''"
            End If
        End If

        ' This copy of the login is passed to EAUpdate as its own argument, apart from the Session
        ' LoginID passed later in the same call.
        Dim loginid As String = Session("LoginID")


        ' EASave returns the new key, which is written to DBID. Everything after this point, and a
        ' later click, therefore treats the task as existing.
        If DBID.Text = "" Then
            Dim oBiz5 = CreateObject("EasyAccess.biz")

            results = oBiz5.EASave("Task", "TaskID", attributestring, Session("LoginType"), Session("LoginID"), Session.SessionID)


            oBiz5 = Nothing
            DBID.Text = results
            CurrentTasklabel.Text = Application.Item(Session("Language") & " Task") & " " & results
        Else

            ' DBID must hold an invariant-culture integer, or Long.Parse raises and control goes
            ' to ErrorHandler when it is installed. The parsed number forms both the where clause,
            ' such as "TaskID = 42", and the id argument.
            Dim ParsedTaskID As Long = Long.Parse(Trim(DBID.Text), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
            Dim taskWhereClause As Object = "TaskID = " & ParsedTaskID.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim UpdateThisTaskIDNoName As Object = ParsedTaskID.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim oBiz3 = CreateObject("EasyAccess.biz")


            results = oBiz3.EAUpdate(UpdateThisTaskIDNoName, "Task", taskWhereClause, loginid, attributestring, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz3 = Nothing
        End If

        'Update the Task Timestamp
        Application.Lock()
        ' Both values are written inside Application.Lock so that other requests never see a new
        ' timestamp paired with an old session id.
        Application("TaskDBTimestamp") = Now
        Application("TaskSubmitterSessionID") = Request("ASP.NET_SessionID") 'This is to identify ourself so we don't refresh from the Cache
        Application.UnLock()

        Dim ContactLoginID As String = ""
        ' DBID is read after the save, so for a new task TaskId already holds the key EASave
        ' returned.
        Dim TaskId As Object = DBID.Text
        ContactLoginID = Session("LoginID")

        ' OrElse keeps Trim from running on a missing Implementor item. Auto-assignment runs only
        ' when no implementor is chosen and AgentAssignments is "Enabled". The group text, or an
        ' empty string, is passed to a separate BizClass.NET object.
        If (IsNothing(Implementor.SelectedItem) OrElse Trim(Implementor.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then
            Dim SelectedImplementorGroup As String
            If Not IsNothing(ImplementorGroup.SelectedItem) = True Then
                If Not Trim(ImplementorGroup.SelectedItem.Text) = "" Then
                    SelectedImplementorGroup = ImplementorGroup.SelectedItem.Text
                Else
                    SelectedImplementorGroup = ""
                End If

            Else
                SelectedImplementorGroup = ""
            End If

            Dim oBizAgent = CreateObject("BizClass.NET")
            returnvalue = oBizAgent.AssignToAgent("Task", TaskId, SelectedImplementorGroup, Session("LoginType"), ContactLoginID, Session.SessionID)
            oBizAgent = Nothing

        End If

        ' The count check runs whenever assignments are enabled, whether or not an assignment was
        ' made above.
        If Session("AgentAssignments") = "Enabled" Then
            Dim oBizAgent3 = CreateObject("BizClass.NET")
            intMessageCount = oBizAgent3.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBizAgent3 = Nothing

        End If

        Dim oBizLocal = CreateObject("EasyAccess.biz")  'object for Biz Class
        ' Status here is the local Boolean, not the dropdown, and the calls below overwrite it.
        Status = oBizLocal.CheckNotificationCriteria(TaskId, ContactLoginID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBizLocal = Nothing

        'Check if it is a Pre-Defined Task
        Dim prechangerequest

        ' Only a numeric change request text triggers these steps. For that request the code
        ' checks predefined tasks and approvals, recalculates its SLA, and runs notification
        ' criteria for "Change" and then "Approval, Change".
        If Not IsNothing(ChangeRequestID.SelectedItem) = True Then
            If IsNumeric(Me.ChangeRequestID.SelectedItem.Text) Then
                prechangerequest = ChangeRequestID.SelectedItem.Text

                Dim oBiz1 = CreateObject("EasyAccess.biz")  'object for Biz Class
                results = oBiz1.checkPreDefinedTasks(prechangerequest, "Change", ContactLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz1 = Nothing

                Dim oBiz13 = CreateObject("EasyAccess.biz")  'object for Biz Class
                results = oBiz13.checkPreDefinedApprovals(prechangerequest, "Change", ContactLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz13 = Nothing

                'Get the SLA for the Change Request
                Dim oBiz3 = CreateObject("EasyAccess.biz")  'object for Biz Class
                results = oBiz3.checkSLA(prechangerequest, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz3 = Nothing

                'Check if we should send an eMail to the Requester
                Dim oBiz4 = CreateObject("EasyAccess.biz")  'object for Biz Class
                Status = oBiz4.CheckNotificationCriteria(prechangerequest, ContactLoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz4 = Nothing

                Dim oBiz15 = CreateObject("EasyAccess.biz")  'object for Biz Class
                Status = oBiz15.CheckNotificationCriteria(prechangerequest, ContactLoginID, "Approval, Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz15 = Nothing
            End If
        End If


        Dim oBiz6 = CreateObject("EasyAccess.biz")  'object for Biz Class
        ' The task's own SLA check runs on every save, linked or not.
        results = oBiz6.checkSLA(TaskId, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz6 = Nothing

        ' The caption becomes the localized "Modify", and the buttons that need a stored record
        ' are enabled.
        SaveTask.Text = Application.Item(Session("Language") & " Modify")
        Me.DeleteTask.Enabled = True
        Me.ChangeButton.Enabled = True
        Me.Worklog.Enabled = True
        Me.AttachmentsButton.Enabled = True
        Me.Audit.Enabled = True
        Me.Associations.Enabled = True

        'Remove the old Variable from the session
        Session.Remove("RecordLockTaskID")
        'Add the current DB ID to the session in case the user decides to leave by clicking on a button on the MasterPage
        Session.Add("RecordLockTaskID", TaskId)

        'Set the locking Session variable to ensure that the user does not accidentially switch to a new record without saving his lock and locking
        'the new record
        Session.Remove("RecordLockTaskIDTryAndGetLock")
        'Add the current DB ID to the session in case the user decides to leave by clicking on a button on the MasterPage
        Session.Add("RecordLockTaskIDTryAndGetLock", TaskId)
        ' The record-lock keys above now hold TaskId, so the reloaded page refers to the task just
        ' saved. The redirect ends this request with ThreadAbortException.
        Response.Redirect("Task.aspx")
        ' Without this line a normal run would fall into ErrorHandler.
        Exit Sub

ErrorHandler:
        ' The thread-abort raised by Response.Redirect is ignored here. Other errors appear as a
        ' critical MsgBox, with quotes doubled and CR/LF turned into spaces so the VBScript string
        ' literal stays on one line and intact. Work already saved is not undone.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


End Class
