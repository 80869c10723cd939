Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports System.DateTime
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Cryptography
Imports System.Globalization.CultureInfo
Imports FreeTextBoxControls

Public Class ServiceRequestSearch
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the session ID read from the request in Page_Load. DataGrid1_Click compares it with
    ''' the submitter session IDs kept in Application state, so it must be set on every request
    ''' before a grid click is handled.
    ''' </summary>
    Dim CurrentSession As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs before Page_Load and only calls the designer's empty InitializeComponent, so no control
    ''' setup happens here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, before any button or grid event handler. It checks the login, fills
    ''' the filter dropdowns once, binds the grid with the criteria saved in session, and shows the
    ''' worklog count for any locked request. The button handlers that run afterwards rebind the
    ''' grid themselves when the criteria change.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim User As ADODB.Recordset
        Dim obj

        ' When tracing is anything other than "False", runtime errors are raised to the caller.
        ' With "False" set, any error jumps to L0 at the end of the sub, and the remaining steps
        ' of the load are silently skipped.
        If Session("Tracing") = "False" Then On Error GoTo L0
        'Get all the session variables        
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is ignored. Any other value sets the session culture, which
            ' governs how IsDate and CDate read the typed dates in QuickSearch_Click.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Clears any script left over from the previous request, so a validation message box is
        ' emitted only once.
        ErrorMessage.Text = ""

        ' Request.Item searches the query string, form, cookies and server variables, so this
        ' picks up the session cookie value for the later comparison in DataGrid1_Click.
        CurrentSession = Request.Item("ASP.NET_SessionID")
        ' A missing LoggedIn key means the session expired or was never started. The redirect
        ' carries a flag so the login page can say so.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Only agent-type logins are rechecked against the database on every load. Contact and
        ' LDAP-Contact logins skip StillLoggedIn.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            If Not StillLoggedIn() Then
                Response.Redirect("Login.aspx")
            End If
        End If

        'Populate the "Status" dropdownlist       This retrieves the original list in the system tables and reuses the nonunique values.
        Dim StatusRs As New ADODB.Recordset

        ' The tooltip is reassigned on every request, even though the list itself is filled only
        ' once.
        Statusdropdownlist.ToolTip() = "Please select the Status"

        ' The list is only empty on the first request. On postbacks view state restores the items,
        ' so the business object is not called again and the user's selection survives.
        If Statusdropdownlist.Items.Count < 1 Then

            obj = CreateObject("EasyAccess.biz")
            With obj
                StatusRs = .getStatusList(("Incident"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            ' The blank first entry is index 0, which ClearButton_Click resets to.
            ' QuickSearch_Click treats a trimmed blank value as "no status filter".
            Statusdropdownlist.Items.Add(" ")           'We require an empty option at the top of the statuses to allow the user to not specify a status. 
            ' Sorting is applied to the recordset before reading. MoveFirst is skipped on an empty
            ' set because it would fail there.
            StatusRs.Sort = "Status Asc"
            'Populate the dropdownlist
            If Not StatusRs.EOF Then
                StatusRs.MoveFirst()
            End If
            While Not StatusRs.EOF
                ' Rows with a null Status are skipped rather than added as empty entries.
                If Not IsDBNull(StatusRs.Fields("Status").Value) Then
                    Statusdropdownlist.Items.Add(StatusRs.Fields("Status").Value)
                End If
                StatusRs.MoveNext()
            End While
            ' Closing the recordset lets StatusRs be reused for the Change list below.
            StatusRs.Close()
            obj = Nothing

            'Merge in the 'Change Request' statuses
            obj = CreateObject("EasyAccess.biz")
            With obj
                ' Change statuses are appended after the Incident ones without removing
                ' duplicates. A status present in both modules therefore appears twice, and each
                ' group is sorted on its own rather than the whole list being sorted together.
                StatusRs = .getStatusList(("Change"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            StatusRs.Sort = "Status Asc"
            'Populate the dropdownlist
            If Not StatusRs.EOF Then
                StatusRs.MoveFirst()
            End If
            While Not StatusRs.EOF
                If Not IsDBNull(StatusRs.Fields("Status").Value) Then
                    Statusdropdownlist.Items.Add(StatusRs.Fields("Status").Value)
                End If
                StatusRs.MoveNext()
            End While

            StatusRs.Close()
            obj = Nothing


        End If


        ' Priority is filled the same way as Status, but only from the Incident list. Values are
        ' PriorityIDs sorted ascending, and QuickSearch_Click later requires them to parse as
        ' Long.
        If Priority.Items.Count < 1 Then
            obj = CreateObject("EasyAccess.biz")
            With obj
                StatusRs = .getPriorityList(("Incident"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            StatusRs.Sort = "PriorityID Asc"
            ' The blank entry is added after the query but before the loop, so it still ends up at
            ' index 0.
            Priority.Items.Add(" ")
            If Not StatusRs.EOF Then
                StatusRs.MoveFirst()
            End If
            While Not StatusRs.EOF
                If Not IsDBNull(StatusRs.Fields("PriorityID").Value) Then
                    Priority.Items.Add(StatusRs.Fields("PriorityID").Value)
                End If
                StatusRs.MoveNext()
            End While

            StatusRs.Close()
            obj = Nothing
        End If

        ' The contact list source depends on two things. If the LDAP server matches the LDAP
        ' authentication server and contact-via-LDAP is enabled, names come from distinct
        ' FirstName/LastName pairs on Incident rows. Otherwise they come from the Contact table.
        If ContactName.Items.Count < 1 Then
            obj = CreateObject("EasyAccess.biz")
            If UCase(Trim(Session("LDAPServer"))) = UCase(Trim(Session("LDAPAuthenticationServer"))) And Session("ContactViaLDAP") = "Enabled" Then
                If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                    If Not IsNothing(Session("LDAPContactCompany")) Then
                        'Want to extract all the contacts in the company that have IncidentIDs
                        With obj
                            ' For an LDAP contact whose company is known, names are grouped from
                            ' every incident of that company. The company value has each single
                            ' quote doubled before being embedded in the SQL text.
                            User = .EAGet("Incident", "FirstName, LastName", "IncidentID > 0 and CompanyName = '" & Replace(Session("LDAPContactCompany"), "'", "''", 1) & "' and CompanyName <> '' and CompanyName is Not Null Group by FirstName, LastName ", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        End With
                    Else
                        'Want to extract only themselves from the list
                        With obj
                            ' For an LDAP contact with no company in session, only the login's own
                            ' incident names are listed, matched on ContactID.
                            User = .EAGet("Incident", "FirstName, LastName", "IncidentID > 0 and ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "' Group by FirstName, LastName ", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        End With
                    End If
                Else
                    'The agent gets to see all contacts
                    With obj
                        ' Agents get every distinct name that appears on any incident, capped at
                        ' the session's MaxRows.
                        User = .EAGet("Incident", "FirstName, LastName", "IncidentID > 0 Group by FirstName, LastName ", Session("MaxRows"), "FirstName, LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End With
                End If
                'Populate the "FirstName LastName" dropdownlist
                ContactName.Items.Add(" ")
                If Not User.EOF Then
                    User.MoveFirst()
                End If
                While Not User.EOF
                    ' A row is listed only when both name parts are non-null. The entry is "First
                    ' Last" with one space, which QuickSearch_Click splits apart again.
                    If Not IsDBNull(User.Fields("FirstName").Value) And Not IsDBNull(User.Fields("LastName").Value) Then
                        ContactName.Items.Add(User.Fields("FirstName").Value & " " & User.Fields("LastName").Value)
                    End If
                    User.MoveNext()
                End While
                User.Close()
                obj = Nothing

            Else

                ' In the non-LDAP branch, a contact sees every Contact row in the same company as
                ' their own ContactID record. The row cap of 999999 means no practical limit.
                If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                    'Want to extract all the contacts in the company that have IncidentIDs
                    With obj
                        User = .EAGet("Contact", "FirstName, LastName", "CompanyName in (select CompanyName from Contact where ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "')", 999999, "FirstName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End With
                Else
                    'The agent gets to see all contacts
                    With obj
                        ' "1=1" is a where clause that matches every row, so agents get the whole
                        ' Contact table.
                        User = .EAGet("Contact", "FirstName, LastName", "1=1", 999999, "FirstName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End With
                End If
                'Populate the "FirstName LastName" dropdownlist
                ContactName.Items.Add(" ")
                If Not User.EOF Then
                    User.MoveFirst()
                End If
                While Not User.EOF
                    If Not IsDBNull(User.Fields("FirstName").Value) And Not IsDBNull(User.Fields("LastName").Value) Then
                        ContactName.Items.Add(User.Fields("FirstName").Value & " " & User.Fields("LastName").Value)
                    End If
                    User.MoveNext()
                End While
                User.Close()
                obj = Nothing
            End If
        End If

        ' English tooltips are set only on the first request, because view state carries them
        ' across postbacks.
        If Page.IsPostBack = False Then
            LoadTooltip()
        End If

        ' Any non-English language replaces the control captions on every request by looking up
        ' "<Language> <English caption>" keys in Application state.
        If Session("Language") <> "English" Then
            Translate()
        End If

        ' "1=2" matches no rows, so a first visit binds an empty grid. BindData checks for this
        ' prefix to leave the results label blank instead of saying nothing was found.
        If IsNothing(Session("gbl_ServiceRequestSearchCriteriaString")) Then
            Session.Add("gbl_ServiceRequestSearchCriteriaString", "1=2")
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' This binds with the criteria saved by an earlier search. On a postback from the search
        ' button, QuickSearch_Click runs after this and binds again with the new criteria.
        Call PopulateTable()


        ' The results timestamps are refreshed only on a first request. DataGrid1_Click compares
        ' them with the database change times in Application state to decide whether the shown
        ' rows are stale.
        If Page.IsPostBack = False Then
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", System.DateTime.Now)
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", System.DateTime.Now)
        End If


        Call SetLoginView()

        ' If the session holds a numeric locked request ID, the worklog link shows how many
        ' worklogs that request has.
        If Not IsNothing(Session("RecordLockServiceRequestID")) Then        'Have we got a record lock on something?
            If IsNumeric(Session("RecordLockServiceRequestID")) = True Then 'IS this a numeric IncidentID?
                Dim UserOverview As New ADODB.Recordset
                obj = CreateObject("EasyAccess.biz")
                If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                    With obj
                        ' For incidents, the count comes from the IncidentWorkLog rows returned
                        ' for that IncidentID with WorklogID < 0, limited to 999 rows. The ID is
                        ' concatenated as a number, which is why IsNumeric is checked first.
                        UserOverview = .EAGet("IncidentWorkLog", "IncidentID", "WorklogID < 0 and IncidentID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)           'The purpose of this is to get a record count of worklogs for this incident.
                    End With
                Else
                    'Go get the number of worklogs for this ChangeID
                    With obj
                        ' Any lock type other than "Incident Request" is counted against
                        ' ChangeWorkLog by ChangeID, with no WorklogID condition.
                        UserOverview = .EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockServiceRequestID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)           'The purpose of this is to get a record count of worklogs for this incident.
                    End With
                End If
                ' With zero worklogs, the link keeps whatever text Translate or the markup gave
                ' it. Exactly 1 uses the singular caption; for example, 3 rows give "3 " plus the
                ' translated plural "Worklogs".
                If UserOverview.RecordCount > 0 Then
                    Worklog.ForeColor() = Color.DarkBlue()
                    Worklog.Font.Bold() = True
                    If UserOverview.RecordCount = 1 Then
                        Worklog.Text() = CStr(UserOverview.RecordCount) & " " & Application.Item(Session("Language") & " Worklog")
                    Else
                        Worklog.Text() = CStr(UserOverview.RecordCount) & " " & Application.Item(Session("Language") & " Worklogs")
                    End If
                End If
                UserOverview.Close()
                obj = Nothing
            End If
        End If
' Target of the error handler. Reaching it skips every step not yet done in this load.
L0:

    End Sub

    ''' <summary>
    ''' Only English gets tooltips. Other languages keep whatever tooltips the markup defines.
    ''' </summary>
    Private Sub LoadTooltip()
        If Session("Language") = "English" Then
            IncidentID.ToolTip() = "Please enter the IncidentID"
            QuickSearch.ToolTip() = "Click here to perform the Search"
            SearchButton.ToolTip() = "Current Page - Search Incidents"
            Incident.ToolTip() = "Click here to create and update Incidents"
            ClearButton.ToolTip() = "Click here to clear out all fields and the Search Results"
            SortBy.ToolTip() = "Select which field the Search Results will sort by"
            SortByLabel.ToolTip() = "Select which field the Search Results will sort by"
            SortOrder.ToolTip() = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            ' This assignment replaces the sort-by text set two lines above, so SortByLabel ends
            ' with the sort-order wording.
            SortByLabel.ToolTip() = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            PriorityLabel.ToolTip() = "Please select the Priority to search for"
            IncidentIDLabel.ToolTip() = "Please enter the IncidentID to search for"
            ContactLabel.ToolTip() = "Please select the Contact to search for"
            StatusLabel1.ToolTip() = "Please select the Status to search for"
            StartDateLabel.ToolTip() = "Please select the Start date to search for"
            EndDateLabel.ToolTip() = "Please select the End date to search for "
            SDate.ToolTip() = "Please select the Start date to search for"
            EDate.ToolTip() = "Please select the End date to search for"
            SaveSrchCheckBox.ToolTip() = "Click here to save the current search parameters"
            DataGrid1.ToolTip() = "Click on an Incident ID to go to that Incident"

        End If

    End Sub
    ''' <summary>
    ''' Each caption is fetched from Application state under "&lt;Language&gt; &lt;English
    ''' text&gt;". A missing key yields Nothing, which leaves the control with empty text.
    ''' </summary>
    Private Sub Translate()
        QuickSearchLabel.Text() = Application.Item(Session("Language") & " Incident Search")
        SearchButton.Text() = Application.Item(Session("Language") & " Search")
        Incident.Text() = Application.Item(Session("Language") & " Incident")
        ' This plural caption may be replaced later in Page_Load by the live worklog count,
        ' because Translate runs before that step.
        Worklog.Text() = Application.Item(Session("Language") & " Worklogs")
        Attachments.Text() = Application.Item(Session("Language") & " Attachments")
        LastNameLabel.Text() = Application.Item(Session("Language") & " Last Name")
        PriorityLabel.Text() = Application.Item(Session("Language") & " Priority")
        IncidentIDLabel.Text() = Application.Item(Session("Language") & " ID")
        PriorityLabel.Text() = Application.Item(Session("Language") & " Priority")
        StatusLabel1.Text() = Application.Item(Session("Language") & " Status")
        StartDateLabel.Text() = Application.Item(Session("Language") & " Start Date")
        EndDateLabel.Text() = Application.Item(Session("Language") & " End Date")
        StartNewIncident.Text() = Application.Item(Session("Language") & " Clear Incident")
        MainConsole.Text() = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text() = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text() = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text() = Application.Item(Session("Language") & " Change My Password")
        Logout.Text() = Application.Item(Session("Language") & " Logout")
        QuickSearch.Text() = Application.Item(Session("Language") & " Search")
        ClearButton.Text() = Application.Item(Session("Language") & " Clear")
    End Sub
    ''' <summary>
    ''' Checks the typed filters, builds a SQL where clause from every field that is filled in,
    ''' joining the parts with " And ", and saves it in session. It then rebinds from page 1. Each
    ''' validation failure sends a client-side message box script through ErrorMessage and leaves
    ''' the saved criteria unchanged.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        Dim TempCriteria As String
        Dim ContactFirstName As String
        Dim ContactLastName As String

        Dim SDateTime As Date
        Dim ADateTime As String
        Dim EDateTime As String

        ' With error trapping on, any failure, such as a name without a space in the contact split
        ' below, jumps to NoRecord and abandons the search silently.
        If Session("Tracing") = "False" Then On Error GoTo NoRecord
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The ID is concatenated into the SQL unquoted, so only numeric input is accepted. An
        ' empty box means no ID filter.
        If IncidentID.Text <> "" And IsNumeric(IncidentID.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Incident ID must be numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The message box text comes from the language table. The title comes from the session,
        ' and the whole thing is rendered as a VBScript block into the ErrorMessage label.
        If Trim(SDate.Text) <> "" And IsDate(SDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If EDate.Text <> "" And IsDate(EDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        TempCriteria = ""
        If Trim(IncidentID.Text) <> "" Then
            ' The first clause sets TempCriteria. Every later clause checks whether TempCriteria
            ' is still empty to decide whether a leading " And " is needed.
            TempCriteria = "IncidentID = " & IncidentID.Text
        End If

        If Trim(Priority.SelectedItem.Value) <> "" Then
            Dim PriorityValue As Long
            ' The priority is reparsed as a Long and the parsed number, not the raw item text, is
            ' written into the SQL.
            If Not Long.TryParse(Trim(Priority.SelectedItem.Value), PriorityValue) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Priority must be numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            If TempCriteria = "" Then
                TempCriteria = "Priority = " & CStr(PriorityValue)
            Else
                TempCriteria = TempCriteria & " And Priority = " & CStr(PriorityValue)
            End If
        End If

        If Trim(ContactName.SelectedItem.Value) <> "" Then
            ' The selected "First Last" entry is split at its first space. For example, "Mary Ann
            ' Smith" has its first space at position 5, so the first name is Left(…, 4) = "Mary"
            ' and the last name is the remaining 9 characters, "Ann Smith". Both parts then have
            ' their single quotes doubled.
            ContactFirstName = Replace(Left(ContactName.SelectedItem.Value, InStr(ContactName.SelectedItem.Value, " ") - 1), "'", "''", 1)
            ContactLastName = Replace(Right(ContactName.SelectedItem.Value, Len(ContactName.SelectedItem.Value) - InStr(ContactName.SelectedItem.Value, " ")), "'", "''", 1)
            If TempCriteria = "" Then
                ' Parentheses keep the first-name and last-name test together as one condition
                ' when other clauses are joined around it.
                TempCriteria = "(FirstName = '" & ContactFirstName & "' And LastName = '" & ContactLastName & "')"
            Else
                TempCriteria = TempCriteria & " And (FirstName = '" & ContactFirstName & "' And LastName = '" & ContactLastName & "')"
            End If
        End If

        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If TempCriteria = "" Then
                ' Doubling each single quote keeps a status such as O'Hold inside its SQL string
                ' literal.
                TempCriteria = "Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''", 1) & "'"
            Else
                TempCriteria = TempCriteria & " And Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''", 1) & "'"
            End If
        End If

        If Trim(LastName.Text) <> "" Then
            If TempCriteria = "" Then
                ' The last name is a substring match: the text is wrapped in % wildcards for LIKE.
                TempCriteria = "LastName Like '%" & Replace(LastName.Text, "'", "''", 1) & "%'"
            Else
                TempCriteria = TempCriteria & " And LastName Like '%" & Replace(LastName.Text, "'", "''", 1) & "%'"
            End If
        End If

        ' The date range is added if either date box has text. A missing end defaults to far in
        ' the future and a missing start to far in the past, so giving one date filters only on
        ' that side.
        If SDate.Text <> "" Or EDate.Text <> "" Then
            'Want to check that the two first if... things below never, ever trigger
            If Not IsNothing(SDate) Then
                If IsDate(SDate.Text) = False And SDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If


            If Not IsNothing(EDate) Then
                If IsDate(EDate.Text) = False And EDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If

            If IsNothing(EDate) Then
                ' This open-ended upper bound is used when the end box is empty. It is parsed by
                ' CDate a few lines down.
                EDateTime = "2039-12-31 00:00:01"		'Some remote time in the future.
            Else
                If EDate.Text = "" Then
                    EDateTime = "2039-12-31 00:00:01"       'Some remoteish time in the future.
                Else
                    EDateTime = EDate.Text
                End If
            End If

            If IsNothing(SDate) Then
                ADateTime = "1990-01-01 23:59:59:"		'Want to display the worklogs even if they have a silly record in the system.  We also needs a timestamp that works for any database.
            Else
                If SDate.Text = "" Then
                    ' This open-ended lower bound is used when the start box is empty, so old
                    ' incidents are not excluded.
                    ADateTime = "1990-01-01 23:59:59"   'Want to display the worklogs even if they have a silly record in the system.  We also needs a timestamp that works for any database.
                Else
                    ADateTime = SDate.Text
                End If
            End If

            ' Both bounds are rebuilt as year-month-day text without zero padding. The start is
            ' pinned to 00:00:01 and the end to 23:59:59, so the same date in both boxes covers
            ' that whole day. For example, a month of 3 becomes "-3-" in the text.
            SDateTime = CDate(ADateTime)
            ADateTime = CStr(Microsoft.VisualBasic.Year(SDateTime)) & "-" & CStr(Microsoft.VisualBasic.Month(SDateTime)) & "-" & CStr(Microsoft.VisualBasic.Day(SDateTime)) & " 00:00:01"

            SDateTime = CDate(EDateTime)
            EDateTime = CStr(Microsoft.VisualBasic.Year(SDateTime)) & "-" & CStr(Microsoft.VisualBasic.Month(SDateTime)) & "-" & CStr(Microsoft.VisualBasic.Day(SDateTime)) & " 23:59:59"

            If TempCriteria = "" Then
                ' The bounds go into the SQL as quoted strings compared against StartDate.
                ' BindData later renames StartDate to CreateDate for the Change and Requisition
                ' queries.
                TempCriteria = "StartDate >= '" & ADateTime & "' And StartDate <= '" & EDateTime & "'"
            Else
                TempCriteria = TempCriteria & " And StartDate >= '" & ADateTime & "' And StartDate <= '" & EDateTime & "'"
            End If
        End If

        ' No filters at all becomes "1=1", which lists every request rather than the "1=2" empty
        ' state.
        If Len(Trim(TempCriteria)) = 0 Then
            TempCriteria = "1=1"
        End If

        ' The criteria are stored in session rather than kept locally, because Page_Load, paging
        ' and sorting all rebind from this key on later requests.
        Call Session.Remove("gbl_ServiceRequestSearchCriteriaString")
        Call Session.Add("gbl_ServiceRequestSearchCriteriaString", TempCriteria)
        Call Session.Remove("ServiceRequestSearchDatagridPage")
        Call Session.Add("ServiceRequestSearchDataGridPage", 0)
        ' Resetting to the first page before binding matters: a new result set with fewer pages
        ' than the old page index could otherwise show an empty grid.
        DataGrid1.CurrentPageIndex = 0                               'Fix DNN-2115, go back to page 1 of the search results.  Otherwise it can look like no records were found incorrectly.
        Call PopulateTable()

        Exit Sub
' Label for trapped errors. The sub ends with no message shown.
NoRecord:
    End Sub

    ''' <summary>
    ''' Gates the grid on Incident read permission, turns long sort-order words into SQL keywords,
    ''' and binds the results. LDAP contacts bypass the permission result entirely.
    ''' </summary>
    Public Sub PopulateTable()

        If Session("Tracing") = "False" Then On Error GoTo err_heaven

        'Permission Check
        If CheckPermissions(Replace(Session("LoginID"), "'", "''", 1), "Read", "Incident") = False And Session("LoginType") <> "LDAP-Contact" Then
            ' Without permission, the grid keeps whatever it last showed and only a message box
            ' script is emitted.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view an Incident."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' "Ascending" and "Descending" are stored as "Asc" and "Desc". Values that are already
        ' short, or missing, are left unchanged.
        If Session("gbl_ServiceRequestSortByOrder") = "Ascending" Then
            Session.Remove("gbl_ServiceRequestSortByOrder")
            Session.Add("gbl_ServiceRequestSortByOrder", "Asc")
        End If
        If Session("gbl_ServiceRequestSortByOrder") = "Descending" Then
            Session.Remove("gbl_ServiceRequestSortByOrder")
            Session.Add("gbl_ServiceRequestSortByOrder", "Desc")
        End If

        Call BindData()


L0:
        Exit Sub
' Trapped errors from the permission call or the bind end here silently.
err_heaven:
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        Response.Redirect("ServiceRequest.aspx")
    End Sub

    ''' <summary>
    ''' Resets every filter control and hides the results. It does not change the saved criteria
    ''' string, so the next postback's Page_Load binds with the last search again.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo err_heaven
        Priority.SelectedIndex = 0
        ' Index 0 is the blank entry added during population. Its text and value are forced to ""
        ' so QuickSearch_Click's Trim check sees no filter.
        Priority.SelectedItem.Text = ""
        Priority.SelectedItem.Value = ""
        Statusdropdownlist.SelectedIndex = 0
        Statusdropdownlist.SelectedItem.Text = ""
        Statusdropdownlist.SelectedItem.Value = ""
        IncidentID.Text = ""
        ContactName.SelectedIndex = 0
        ContactName.SelectedItem.Text = ""
        ContactName.SelectedItem.Value = ""
        SaveSrchCheckBox.Checked = False
        SDate.Text = ""
        EDate.Text = ""
        DataGrid1.DataSource = Nothing
        ' The page index is reset here as well, so a later bind starts on page 1.
        DataGrid1.CurrentPageIndex = 0                               'Fix DNN-2115, go back to page 1 of the search results.  Otherwise it can look like no records were found incorrectly.
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        LastName.Text = ""

        ' Only the saved page number is removed. The sort column and order stay in session for the
        ' next search.
        Call Session.Remove("ServiceRequestSearchDatagridPage")
L0:
        Exit Sub
err_heaven:

    End Sub
    ''' <summary>
    ''' Delegates the check to the business object and returns its result. For LDAP logins the agent
    ''' ID is replaced by the login type string, so permission is decided per login type rather than
    ''' per user. A trapped error returns the Boolean default, False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim CheckPermissionsClass
        If Session("Tracing") = "False" Then On Error GoTo err_heaven
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        CheckPermissionsClass = CreateObject("EasyAccess.biz")
        CheckPermissions = CheckPermissionsClass.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissionsClass = Nothing
L0:
        Exit Function
err_heaven:
    End Function


    'The purpose of SetLoginView is to set all the hyperlinks, buttons, menus, etc to be able to have focus/be disabled/invisible 
    'based on things like RecordLocks, Permissions, Contact vs. Agent, etc.
    Public Function SetLoginView()
        Dim ContactVersion As Boolean

        If Session("Tracing") = "False" Then On Error GoTo err_heaven

        'Check if this a Contact or not
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ContactVersion = True
        Else
            ContactVersion = False
        End If


        'Check the IncidentGOT a looking Read Permission
        If Me.CheckPermissions(Replace(Session("LoginID"), "'", "''", 1), "Read", "Incident") = False Then
            Incident.Enabled = False
            SearchButton.Enabled = False
        End If

        ' Worklog and attachment pages act on the locked request, so their links are enabled only
        ' while a lock ID is in session.
        If Session("RecordLockServiceRequestID") Is Nothing Then                   'Do not have an existing record lock 
            Worklog.Enabled() = False
            Attachments.Enabled = False
        Else
            Worklog.Enabled = True
            Attachments.Enabled = True
        End If

L0:
        Exit Function
err_heaven:
    End Function

    ''' <summary>
    ''' Handles header clicks on the grid. Clicking the current sort column again flips between Desc
    ''' and Asc. Clicking a different column keeps the existing direction and just changes the
    ''' column.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo err_heaven

        ' On the first sort the column key may be absent, so this comparison fails and the
        ' direction stays as BindData defaulted it.
        If Session("ServiceRequestSearchSortColumn") = e.SortExpression Then
            If Session("ServiceRequestSearchSortOrder") = "Desc" Then
                Session.Remove("ServiceRequestSearchSortOrder")
                Session.Add("ServiceRequestSearchSortOrder", "Asc")
            Else
                Call Session.Remove("ServiceRequestSearchSortOrder")
                Call Session.Add("ServiceRequestSearchSortOrder", "Desc")
            End If
        End If
        Call Session.Remove("ServiceRequestSearchSortColumn")
        Call Session.Add("ServiceRequestSearchSortColumn", e.SortExpression)

        ' The column number is the grid position of the clicked column and is used only to shade
        ' that column. C11 (Request Type) is added first in BindData, so it is column 0, and C1
        ' through C10 follow as 1 through 10.
        Call Session.Remove("ServiceRequestSearchSortColumnNumber")
        If Session("ServiceRequestSearchSortColumn") = "C11" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 0)
        End If

        If Session("ServiceRequestSearchSortColumn") = "C1" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 1)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C2" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 2)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C3" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 3)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C4" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 4)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C5" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 5)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C6" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 6)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C7" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 7)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C8" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 8)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C9" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 9)
        End If
        If Session("ServiceRequestSearchSortColumn") = "C10" Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 10)
        End If
        ' Rebinding uses the new sort keys from session. The current page index is kept.
        Call BindData()

L0:
        Exit Sub
err_heaven:
    End Sub


    ''' <summary>
    ''' Stores the new page so the index survives later binds, then rebinds to show that page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ServiceRequestSearchDatagridPage")
        Session.Add("ServiceRequestSearchDatagridPage", DataGrid1.CurrentPageIndex)
        Call BindData()
    End Sub

    ''' <summary>
    ''' Handles a click on a RequestID link. If the search results are older than the last recorded
    ''' change to the database, it refreshes them and asks the user to pick again. Otherwise it
    ''' releases any previous lock, stores the clicked request's ID and type, and redirects to the
    ''' request page.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim CurrentDBTimeStamp As Date
        Dim ChangeDBTimestamp As Date
        Dim IncidentID As String

        ' Application state holds the times of the last Incident and Change modifications. They
        ' are compared with the per-session timestamps set when the results were loaded.
        CurrentDBTimeStamp = CDate(Application("IncidentDBTimestamp"))
        ChangeDBTimestamp = CDate(Application("ChangeDBTimestamp"))

        'Determines which link was clicked

        If e.CommandName = "IncidentID_Click" Then

            'Ask the database if any of the timestamps / dates in the incident or change modules has been altered for the given service request. 
            If e.Item.Cells(10).Text = "Incident Request" And DateDiff(DateInterval.Second, CurrentDBTimeStamp, CDate(Session("IncidentSearchResultsTimestamp"))) < 0 Or e.Item.Cells(10).Text = "Change Request" And DateDiff(DateInterval.Second, ChangeDBTimestamp, CDate(Session("ChangeSearchResultsTimestamp"))) < 0 Then

                ' A negative DateDiff means the session's results timestamp is earlier than the
                ' database change. And binds tighter than Or, so each type's condition is tested
                ' as its own pair. Refreshing is skipped when this same session made the latest
                ' change, because its own edit does not make its list stale.
                If CurrentSession.Equals(Application("IncidentSubmitterSessionID")) = False And e.Item.Cells(10).Text = "Incident Request" Then
                    'Need to refresh the list of contacts as the number of entities could have changed (the list is dynamically generated and only current contacts with recent incidents/changes are displayed
                    Call BindData()
                    ' The timestamp is reset after the refresh, so the next click on the new rows
                    ' passes the staleness test.
                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", System.DateTime.Now)
                    NumFoundLabel.Text() = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If

                If CurrentSession.Equals(Application("ChangeSubmitterSessionID")) = False And e.Item.Cells(10).Text = "Change Request" Then
                    'Need to refresh the list of contacts as the number of entities could have changed (the list is dynamically generated and only current contacts with recent incidents/changes are displayed
                    Call BindData()
                    Session.Remove("ChangeSearchResultsTimestamp")
                    Session.Add("ChangeSearchResultsTimestamp", System.DateTime.Now)
                    NumFoundLabel.Text() = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If                                                                      'End of: if timestamp has changed 
                ' The key is read from DataKeys by row index, not from the cell text. This depends
                ' on DataKeyField being set on the grid.
                IncidentID = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))
                ' Highlighted worklog and contact-worklog state belongs to the previously opened
                ' request and is cleared before switching.
                Session.Remove("HighlightedWorklogEntry")
                Session.Remove("HighlightedWorklogDate")
                Session.Remove("HighlightedWorklogDuration")
                Session.Remove("HighlightedWorklog")
                Session.Remove("RecordLockWorklogID")
                Session.Remove("HighlightedContactWorklog")
                Session.Remove("ContactWorklogSelectionPageIndex")
                ' Releases the database lock on the previously locked request and clears incident
                ' dirty data. This must happen before the new ID overwrites
                ' RecordLockServiceRequestID, since ClearDirtyData reads that key.
                Call ClearDirtyData()
                Dim clsbizIncident As New bizClass
                Call clsbizIncident.ClearIncidentDirtyData()
                clsbizIncident = Nothing

                ' Removing before adding keeps a single lock ID in session.
                Session.Remove("RecordLockServiceRequestID")                                 'Remove Record Lock ID first as we should not be using multiple IDs
                Session.Add("RecordLockServiceRequestID", IncidentID)

                Session.Remove("IncidentLocked")
                Session.Remove("RecordLockServiceRequestIDTryAndGetLock")

                ' After the add, remove and add again, the session holds one entry with the
                ' clicked ID.
                Session.Add("RecordLockServiceRequestIDTryAndGetLock", IncidentID)          'Kludge that is only used 1 time on the incident page.
                Session.Remove("RecordLockServiceRequestIDTryAndGetLock")                                 'Remove Record Lock ID first as we should not be using multiple IDs
                Session.Add("RecordLockServiceRequestIDTryAndGetLock", IncidentID)
                Session.Remove("RecordLockPreDefinedServiceRequestType")
                ' Column 0 is the Request Type column (C11), so this stores "Incident Request",
                ' "Change Request" or "Requisition Request". Page_Load uses this value to choose
                ' which worklog table to count.
                Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
                Response.Redirect("ServiceRequest.aspx")
        End If                                                                          'End of:  If e.CommandName = "IncidentID_Click" Then
    End Sub

    ''' <summary>
    ''' Runs one UNION query over Change, Requisition and Incident with a shared column alias scheme
    ''' C1–C11, then rebuilds the grid columns and binds. It also writes the counters and colours
    ''' rows by status and priority. The saved incident criteria are rewritten per table, and
    ''' contacts are restricted to their own or their company's rows.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo err_heaven
        Dim UserRecordset As New System.Data.DataSet
        Dim TempCriteria1 As String
        Dim TempCriteria2 As String
        Dim TempCriteria3 As String
        Dim TempColumn As BoundColumn
        Dim TempColumn2 As BoundColumn
        Dim TempColumn3 As BoundColumn
        Dim TempI As Integer
        Dim TempColumn22 As ButtonColumn
        Dim TempSQLCriteria As String
        Dim obj
        Dim TempColumn1 As BoundColumn
        Dim RecordCount
        Dim MaxRows
        Dim TempColumn4 As BoundColumn
        Dim TempColumn5 As BoundColumn
        Dim TempColumn6 As BoundColumn
        Dim UpperNumber As Integer
        Dim LowerNumber As Integer


        ' This copy filters the Incident part and receives the contact restriction below. The
        ' Change and Requisition filters are derived separately from the same session string.
        TempSQLCriteria = Session("gbl_ServiceRequestSearchCriteriaString")

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            If IsNothing(Session("LDAPContactCompany")) Then
                If Len(TempSQLCriteria) < 1 Then
                    ' A contact with no LDAP company is limited to rows whose ContactID equals
                    ' their login. The length check avoids a leading " And " when the criteria are
                    ' empty.
                    TempSQLCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "'"
                Else
                    TempSQLCriteria = TempSQLCriteria & " And ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "'"
                End If
            Else
                If Len(TempSQLCriteria) < 1 Then
                    ' With an LDAP company in session, the company value itself is compared
                    ' against ContactID.
                    TempSQLCriteria = "ContactID = '" & Replace(Session("LDAPContactCompany"), "'", "''", 1) & "'"
                Else
                    TempSQLCriteria = TempSQLCriteria & " And ContactID = '" & Replace(Session("LDAPContactCompany"), "'", "''", 1) & "'"
                End If

            End If

        End If

        MaxRows = Session("MaxRows")

        TempCriteria1 = Session("gbl_ServiceRequestSearchCriteriaString")
        TempCriteria2 = Session("gbl_ServiceRequestSearchCriteriaString")
        ' Field names are swapped by plain text replacement. For example, "IncidentID = 42 And
        ' StartDate >= '…'" becomes "ChangeID = 42 And CreateDate >= '…'" for Change. For
        ' Requisition, IncidentID becomes RequisitionID and StartDate becomes CreateDate. A search
        ' value containing these words would be rewritten too.
        TempCriteria1 = Replace(TempCriteria1, "IncidentID", "ChangeID", 1)
        TempCriteria1 = Replace(TempCriteria1, "StartDate", "CreateDate", 1)
        TempCriteria1 = Replace(TempCriteria1, "ResolutionDate", "CompletionDate", 1)

        TempCriteria2 = Replace(TempCriteria2, "IncidentID", "RequisitionID", 1)
        TempCriteria2 = Replace(TempCriteria2, "StartDate", "CreateDate", 1)
        TempCriteria2 = Replace(TempCriteria2, "ResolutionDate", "CompletionDate", 1)

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            If IsNothing(Session("LDAPContactCompany")) Then
                If Len(TempCriteria1) < 1 Then
                    TempCriteria1 = "ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "'"
                Else
                    TempCriteria1 = TempCriteria1 & " And ContactID = '" & Replace(Session("LoginID"), "'", "''", 1) & "'"
                End If
            Else
                If Len(TempCriteria1) < 1 Then
                    TempCriteria1 = "ContactID = '" & Replace(Session("LDAPContactCompany"), "'", "''", 1) & "'"
                Else
                    TempCriteria1 = TempCriteria1 & " And ContactID = '" & Replace(Session("LDAPContactCompany"), "'", "''", 1) & "'"
                End If

            End If

            ' A contact holding Change "Global View" permission has the whole Change filter
            ' replaced, search criteria included, by membership of the assigned group through
            ' GroupMembers.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''", 1), "Global View", "Change") = True Then
                TempCriteria1 = "AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''", 1) & "'))"
            End If
            ' A contact's requisition requests are limited to the contact's own too.
            TempCriteria2 = IIf(Len(TempCriteria2) < 1, "", TempCriteria2 & " And ") & "ContactID = '" & Replace(IIf(IsNothing(Session("LDAPContactCompany")), Session("LoginID"), Session("LDAPContactCompany")), "'", "''", 1) & "'"
        End If

        ' Defaults are newest-first on C1, the request ID. These keys are created only when
        ' missing, so later sorts keep their choices.
        If IsNothing(Session("ServiceRequestSearchSortOrder")) Then
            Session.Add("ServiceRequestSearchSortOrder", "Desc")
        End If

        If IsNothing(Session("ServiceRequestSearchSortColumn")) Then
            Session.Add("ServiceRequestSearchSortColumn", "C1")
        End If

        If IsNothing(Session("ServiceRequestSearchSortColumnNumber")) Then
            Session.Add("ServiceRequestSearchSortColumnNumber", 0)
        End If
        ' Each select uses the same aliases C1–C11 so the union lines up. C11 is a literal type
        ' label, and the summary is cast to nvarchar(1024) so the three queries yield the same
        ' column type for the union.
        TempCriteria3 = "select IncidentID as C1, CompanyName as C2, ContactID as C3, Status as C4, Priority as C5, StartDate as c6, ContactPhone as C7, AssignedTo as C8, AssignedToGroup as C9, Cast(Summary as nvarchar(1024)) as C10, 'Incident Request' as C11 "
        ' This string starts at the Change column list without SELECT. The Incident select list
        ' added last has no FROM or WHERE; the table name "Incident" and the Incident filter go to
        ' EAGet as separate arguments.
        TempCriteria1 = " ChangeID as C1, Company as C2, ContactID as C3, Status as C4, Priority as C5, CreateDate as c6, Phone as C7, AssignedTo as C8, AssignedToGroup as C9, Cast(Summary as nvarchar(1024)) as C10, 'Change Request' as C11 from Change Where ChangeID > 0 and (" & TempCriteria1 & ") "
        TempCriteria2 = " Union select RequisitionID as C1, CompanyName as C2, ContactID as C3, Status as C4, Priority as C5, StartDate as c6, ContactPhone as C7, AssignedTo as C8, AssignedToGroup as C9, Cast(Summary as nvarchar(1024)) as C10, 'Requisition Request' as C11 from Requisition where RequisitionID > 0 and (" & TempCriteria2 & ") "

        obj = CreateObject("BizClass.NET")
        With obj
            ' The sort string is the alias and direction, for example "C1 Desc". The results
            ' arrive as a DataSet, and only its first table is used.
            UserRecordset = .EAGet("Incident", TempCriteria1 & TempCriteria2 & " union " & TempCriteria3, TempSQLCriteria & " And IncidentID > 0", MaxRows, Session("ServiceRequestSearchSortColumn") & " " & Session("ServiceRequestSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' The count is taken before paging, so it is the total number of matches, up to MaxRows,
        ' used in the "Of" figure.
        RecordCount = UserRecordset.Tables(0).Rows.Count

        ' Columns are rebuilt from scratch on every bind. Their order fixes the cell indexes used
        ' later: 0 type, 1 ID link, 2 company, 3 contact, 4 status, 5 priority, 6 start, 7 phone,
        ' 8 assignee, 9 group, 10 summary.
        DataGrid1.Columns.Clear()

        TempColumn = New BoundColumn
        TempColumn.HeaderText() = "Request Type"
        TempColumn.DataField() = "C11"
        TempColumn.Visible() = True
        TempColumn.SortExpression() = "C11"
        DataGrid1.Columns.Add(TempColumn)

        TempColumn22 = New ButtonColumn
        TempColumn22.HeaderText() = Application.Item(Session("Language") & " RequestID")
        TempColumn22.DataTextField() = "C1"
        ' The command name is what DataGrid1_Click checks for before it opens a request.
        TempColumn22.CommandName() = "IncidentID_Click"
        TempColumn22.ItemStyle.ForeColor = Color.Blue
        TempColumn22.SortExpression() = "C1"
        DataGrid1.Columns.Add(TempColumn22)

        TempColumn2 = New BoundColumn
        TempColumn2.HeaderText() = Application.Item(Session("Language") & " Company")
        TempColumn2.DataField() = "C2"
        TempColumn2.SortExpression() = "C2"
        DataGrid1.Columns.Add(TempColumn2)

        TempColumn3 = New BoundColumn
        TempColumn3.HeaderText() = Application.Item(Session("Language") & " Contact")
        TempColumn3.DataField() = "C3"
        TempColumn3.SortExpression() = "C3"
        DataGrid1.Columns.Add(TempColumn3)

        TempColumn4 = New BoundColumn
        TempColumn4.HeaderText() = Application.Item(Session("Language") & " Status")
        TempColumn4.DataField() = "C4"
        TempColumn4.SortExpression() = "C4"
        DataGrid1.Columns.Add(TempColumn4)

        TempColumn5 = New BoundColumn
        TempColumn5.HeaderText() = Application.Item(Session("Language") & " Priority")
        TempColumn5.DataField() = "C5"
        TempColumn5.SortExpression() = "C5"
        DataGrid1.Columns.Add(TempColumn5)

        TempColumn6 = New BoundColumn
        TempColumn6.HeaderText() = " Start"
        TempColumn6.DataField() = "C6"
        TempColumn6.SortExpression() = "C6"
        ' MM/dd/yy applies when C6 arrives as a date value.
        TempColumn6.DataFormatString = "{0:MM/dd/yy}"
        DataGrid1.Columns.Add(TempColumn6)


        TempColumn1 = New BoundColumn
        TempColumn1.HeaderText() = Application.Item(Session("Language") & " Phone")
        TempColumn1.DataField() = "C7"
        TempColumn1.SortExpression() = "C7"
        TempColumn1.DataFormatString = "{0:MM/dd/yy}"
        DataGrid1.Columns.Add(TempColumn1)


        TempColumn = New BoundColumn
        TempColumn.HeaderText() = Application.Item(Session("Language") & " Assigned To")
        TempColumn.DataField() = "C8"
        TempColumn.SortExpression() = "C8"
        DataGrid1.Columns.Add(TempColumn)

        TempColumn = New BoundColumn
        TempColumn.HeaderText() = Application.Item(Session("Language") & " Assigned To Group")
        TempColumn.DataField() = "C9"
        TempColumn.SortExpression() = "C9"
        DataGrid1.Columns.Add(TempColumn)

        TempColumn2 = New BoundColumn
        TempColumn2.HeaderText() = Application.Item(Session("Language") & " Summary")
        TempColumn2.DataField() = "C10"
        TempColumn2.SortExpression() = "C10"
        DataGrid1.Columns.Add(TempColumn2)

        ' Summaries are HTML-encoded in the table before binding, so their text displays
        ' literally. Appending "" turns a DBNull into an empty string first.
        For Each SummaryRow As System.Data.DataRow In UserRecordset.Tables(0).Rows
            SummaryRow("C10") = Server.HtmlEncode(SummaryRow("C10") & "")
        Next
        DataGrid1.DataSource = UserRecordset.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' The "1=2" starting criteria give a blank label instead of "No Search Results", so a
            ' first visit does not look like a failed search.
            If Left(Session("gbl_ServiceRequestSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text() = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor() = Color.White
            End If
        Else
            ' The + binds tighter than &, so the page number is added as a number before being
            ' joined. For example, index 0 shows "1".
            PageLabel1.Text() = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount

            PageLabel1.Visible() = True
            PageLabel1.ForeColor() = Color.White

            DataGrid1.Visible() = True
            ' The arithmetic assumes 20 rows per page. For example, page index 2 holding 20 rows
            ' gives 41 to 60; a last page of 5 rows at index 2 gives 41 to 45.
            UpperNumber = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            LowerNumber = UpperNumber + DataGrid1.Items.Count - 1
            NumFoundLabel.Text() = Application.Item(Session("Language") & " Displaying") & " " & UpperNumber & "-" & LowerNumber & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor() = Color.White
        End If
        UserRecordset.Dispose()
        obj = Nothing

        'Fun with colors!
        For TempI = 0 To DataGrid1.Items.Count - 1
            ' Priority 1 makes the type cell and priority cell red, with the priority in bold.
            If DataGrid1.Items(TempI).Cells(5).Text = "1" Then
                DataGrid1.Items(TempI).Cells(0).ForeColor = Color.Red
                DataGrid1.Items(TempI).Cells(5).ForeColor() = Color.Red
                DataGrid1.Items(TempI).Cells(5).Font.Bold() = True
            End If

            ' Status text is compared with the translated words. Closed, Cancelled or Completed
            ' rows turn grey, and because this runs after the priority rule it removes the red
            ' bold from a priority 1 row.
            If DataGrid1.Items(TempI).Cells(4).Text = Application.Item(Session("Language") & " Closed") _
                Or DataGrid1.Items(TempI).Cells(4).Text = Application.Item(Session("Language") & " Cancelled") _
                Or DataGrid1.Items(TempI).Cells(4).Text = Application.Item(Session("Language") & " Completed") Then
                DataGrid1.Items(TempI).ForeColor = Color.DimGray
                DataGrid1.Items(TempI).Cells(0).ForeColor() = Color.DimGray
                DataGrid1.Items(TempI).Cells(5).ForeColor() = Color.DimGray
                DataGrid1.Items(TempI).Cells(5).Font.Bold() = False
            End If
            ' Open or New rows get dark green text for the row. Cells already given their own
            ' colour above keep it.
            If DataGrid1.Items(TempI).Cells(4).Text = Application.Item(Session("Language") & " Open") _
                Or DataGrid1.Items(TempI).Cells(4).Text = Application.Item(Session("Language") & " New") Then
                DataGrid1.Items(TempI).ForeColor = Color.DarkGreen
            End If

        Next TempI


        ' The saved page index is applied after this bind, so it takes effect on the next bind.
        If IsNothing(Session("ServiceRequestSearchDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = Session("ServiceRequestSearchDatagridPage")
        End If
        ' The column at the saved sort number is shaded. This assumes the number lies within the
        ' 0–10 columns built above; otherwise the error handler ends the sub.
        DataGrid1.Columns(CInt(Session("ServiceRequestSearchSortColumnNumber"))).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(CInt(Session("ServiceRequestSearchSortColumnNumber"))).ItemStyle.BackColor = Color.Gainsboro

L0:
        Exit Sub
err_heaven:

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo err_heaven

        ' Abandoning the session drops all session keys, including any record lock ID, before
        ' returning to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
L0:
        Exit Sub
err_heaven:
    End Sub
    ''' <summary>
    ''' Looks up the login's Status first in Agents by AgentID, then in LDAPLogin by LDAPLoginID. A
    ''' "Logged Out" status gives False, and so does a login found in neither table. A trapped error
    ''' also returns False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim obj
        Dim LoginID As String
        Dim RA As ADODB.Recordset

        If Session("Tracing") = "False" Then On Error GoTo err_heaven
        'If we get someone with a single quote in their name value we need to handle that correctly	
        LoginID = Replace(Session("LoginID"), "'", "''", 1)

        obj = CreateObject("EasyAccess.biz")
        With obj
            RA = .EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' No Agents row means the login may be LDAP, so the same check is repeated against
        ' LDAPLogin.
        If RA.EOF() Then
            StillLoggedIn = False
            RA.Close()
            obj = Nothing
            obj = CreateObject("EasyAccess.biz")
            With obj
                RA = .EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            If RA.EOF() Then
                StillLoggedIn = False
            Else
                ' In LDAPLogin a null status counts as logged in. AndAlso stops a null value from
                ' reaching the string comparison.
                If Not IsDBNull(RA.Fields("Status").Value) AndAlso RA.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            RA.MoveFirst()
            ' In Agents, unlike LDAPLogin, a null status counts as logged out.
            If IsDBNull(RA.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If RA.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        RA.Close()
        obj = Nothing

L0:
        Exit Function
err_heaven:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo err_heaven

        'All attempts to make this function use LDAP only lead it to break password changes when LDAP is in use.

        Response.Redirect("ChangePassword.aspx")

L0:
        Exit Sub
err_heaven:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Contacts and agents have separate profile pages, chosen by login type.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' The flag is removed first and then re-added, so the next page sees "True" rather than an
        ' older value.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("ServiceRequest.aspx")
    End Sub
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("ServiceRequestWorklog.aspx")
    End Sub
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        Response.Redirect("ServiceRequestAttachments.aspx")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console address is taken from the session. If that key is missing, the redirect gets
        ' Nothing.
        Response.Redirect(Session("ConsolePage"))
    End Sub
    ''' <summary>
    ''' Deletes this login's RecordLock rows for the locked request under either the Incident or the
    ''' Change module, and removes the lock ID from session. It then clears incident dirty data
    ''' whether or not a lock was held.
    ''' </summary>
    Public Sub ClearDirtyData()
        Dim ClearIncidentDirtyData As Biz.bizClass
        If Session("Tracing") = "False" Then On Error GoTo err_heaven
        If Not IsNothing(Session("RecordLockServiceRequestID")) Then        'Have we got a record lock on something?
            Dim obj
            Dim WhereClause As String
            Dim Table
            Dim CIDN As VariantType
            WhereClause = ""
            CIDN = Session("RecordLockServiceRequestID")
            ' The lock owner is quoted with its apostrophes doubled. The module ID is concatenated
            ' unquoted, so it is expected to be numeric.
            WhereClause = "LockOwner = '" & Replace(Session("LoginID"), "'", "''", 1) & "' and (EAModule = 'Incident' or EAModule = 'Change') and EAModuleID = " & CIDN
            obj = CreateObject("EasyAccess.biz")
            With obj
                Table = .EADelete("RecordLock", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            obj = Nothing
            ' The session key is dropped only after the delete call, so a trapped failure in the
            ' delete leaves the lock ID in session.
            Session.Remove("RecordLockServiceRequestID")
        End If
        ClearIncidentDirtyData = New Biz.bizClass
        ' This runs even when no lock was held, so dirty incident data is cleared on every call.
        Call ClearIncidentDirtyData.ClearIncidentDirtyData()        'Used to erase all the dirty data out of the system when we clear / re-click an incident from the search results "page."
        ClearIncidentDirtyData = Nothing
L0:
        Exit Sub
err_heaven:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
