' Builds the incident impacted-area form on each request: it checks the login, remembers the
' referring page, and fills the status, company, business unit, site, organization and department
' lists. On first load, the last four lists hold only entries not tied to any parent. When the
' session holds an impacted-area ID and the request is not a postback, it loads that record and
' rebuilds the four hierarchy lists as a cascade, each filtered by the names chosen above it. For
' the incident in the session it then counts worklogs, attachments, approvals, request fields and
' associations and shows each count on its button. Session keys carry all cross-request state, and
' order matters: lists are filled before Translate and RestoreDirtyData, the record is loaded
' after them, and the grid page index is set before BindData while the highlight is applied after
' it.
Imports System.Web.UI.WebControls

Partial Public Class IncidentImpactedAreas
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on every request, first load and postback alike; most list building is guarded by
    ''' IsPostBack or by an empty-list check so that postbacks keep what the user picked. Each data
    ''' access creates a BizClass.NET object with CreateObject and passes the session's LoginType,
    ''' LoginID and SessionID as the last three arguments. It then disposes the DataSet and drops
    ''' the object.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim MyDataSet As DataSet
        Dim MyDataSet2 As DataSet
        Dim MyDataRow As DataRow
        Dim MyDataRow2 As DataRow
        If Session("Tracing") = "False" Then
            ' Error handling is set up only when tracing is "False". A runtime error then jumps to
            ' L0, which shows it in a message box; later steps such as the counts and grid binding do
            ' not run. With tracing on, errors are raised to the caller.
            On Error GoTo L0
        End If

        Dim BizObject As Object
        Dim BizObject2 As Object
        Dim CurrentImpactedAreaID As Object
        Dim y As Integer
        Dim ClauseString As String

        ' Captions come from Application entries keyed by language plus phrase: with
        ' Session("Language") = "English" the key is "English Impacted Area". The caption changes
        ' to the plural form further down once a record is loaded.
        ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Area")
        ErrorMessage.Text = ""
        'Exit Page if not logged in
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect with one argument ends the response by aborting the thread, so
            ' nothing below runs for a user without a session; the resulting ThreadAbortException
            ' is why the handler at L0 ignores that exception type.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' The referrer is stored only on the first request; postbacks come from this page itself,
        ' so LastPage keeps pointing at the page the user arrived from.
        If Page.IsPostBack = False And Not Request.UrlReferrer Is Nothing Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If
        If Me.Page.IsPostBack = False Then
            LoadToolTips()
        End If
        ' Filled only while the list is empty, so a list already holding items is not loaded
        ' twice. The leading blank item lets no status be chosen; items are added by text alone,
        ' so each value equals its text, which the FindByValue lookup on record load relies on.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            BizObject = CreateObject("BizClass.NET")
            ' Unlike EAGet, EASelect is given a whole SQL statement here.
            MyDataSet = BizObject.EASelect("Select Distinct Status FROM Status where EAModule='Impacted Area' ORDER BY Status ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                Status.Items.Add(MyDataRow("Status").ToString)
            Next
            MyDataSet.Dispose()
            BizObject = Nothing

        End If

        'Configure the Company Selection list.
        If Me.Company.Items.Count < 1 Then
            ' Values here are CompanyIDs with names as text. When an existing record is loaded
            ' below, this list is rebuilt with names as both text and value.
            Me.Company.Items.Add(New ListItem("", ""))
            BizObject = CreateObject("BizClass.NET")
            ' Arguments as passed: table, column list, filter ("1=1" keeps every row), row cap,
            ' sort order, then the session credentials.
            MyDataSet = BizObject.EAGet("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                Me.Company.Items.Add(New ListItem(MyDataRow("CompanyName").ToString, MyDataRow("CompanyID").ToString))
            Next
            MyDataSet.Dispose()
            BizObject = Nothing
        End If

        If Me.Page.IsPostBack = False Then
            ' On first load the list is cleared and rebuilt with a blank item at index 0 whose
            ' value is 0, followed by business units not tied to any company.
            Me.BusinessUnit.Items.Clear()
            Me.BusinessUnit.Items.Add(" ")
            Me.BusinessUnit.Items(0).Text = " "
            Me.BusinessUnit.Items(0).Value = 0
            ' y follows the index of the last item added. Rows whose name is null are skipped
            ' without advancing y, so y stays equal to the new item's index: rows A, null, B give
            ' items blank(0), A(1), B(2).
            y = 0
            'Connect to the database and create the object
            BizObject = CreateObject("BizClass.NET")
            MyDataSet = BizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                If IsDBNull(MyDataRow("BusinessUnitName")) = False Then
                    y = y + 1
                    Me.BusinessUnit.Items.Add(MyDataRow("BusinessUnitName").ToString)
                    Me.BusinessUnit.Items(y).Text = MyDataRow("BusinessUnitName").ToString
                    Me.BusinessUnit.Items(y).Value = MyDataRow("BusinessUnitID").ToString
                End If
            Next
            MyDataSet.Dispose()
            BizObject = Nothing
        End If
        ' If nothing filled the list, as on a postback where it holds no items, a blank item with
        ' value 0 is still added so the control is never empty.
        If Me.BusinessUnit.Items.Count < 1 Then
            Me.BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Me.Page.IsPostBack = False Then
            ImpactedAreaSite.Items.Clear()
            ImpactedAreaSite.Items.Add(" ")
            ImpactedAreaSite.Items(0).Text = " "
            ImpactedAreaSite.Items(0).Value = 0
            y = 0
            'Connect to the database and create the object
            BizObject = CreateObject("BizClass.NET")
            ' Only sites tied to neither a business unit nor a company are offered initially;
            ' organization and department below add each further parent level to the same rule.
            MyDataSet = BizObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                If IsDBNull(MyDataRow("SiteName")) = False Then
                    y = y + 1
                    ImpactedAreaSite.Items.Add(MyDataRow("SiteName").ToString)
                    ImpactedAreaSite.Items(y).Text = MyDataRow("SiteName").ToString
                    ImpactedAreaSite.Items(y).Value = MyDataRow("SiteID").ToString
                End If
            Next
            MyDataSet.Dispose()
            BizObject = Nothing
        End If
        If ImpactedAreaSite.Items.Count < 1 Then
            ImpactedAreaSite.Items.Add(New ListItem(" ", 0))
        End If

        If Me.Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            y = 0
            'Connect to the database and create the object
            BizObject = CreateObject("BizClass.NET")
            MyDataSet = BizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                If IsDBNull(MyDataRow("OrganizationName")) = False Then
                    y = y + 1
                    Organization.Items.Add(MyDataRow("OrganizationName").ToString)
                    Organization.Items(y).Text = MyDataRow("OrganizationName").ToString
                    Organization.Items(y).Value = MyDataRow("OrganizationID").ToString
                End If
            Next
            MyDataSet.Dispose()
            BizObject = Nothing
        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Me.Page.IsPostBack = False Then
            Me.Department.Items.Clear()
            Me.Department.Items.Add(" ")
            Me.Department.Items(0).Text = " "
            Me.Department.Items(0).Value = 0
            y = 0
            'Connect to the database and create the object
            BizObject = CreateObject("BizClass.NET")
            ' Departments must be free of all four parent levels: company, business unit, site and
            ' organization.
            MyDataSet = BizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow In MyDataSet.Tables(0).Rows
                If IsDBNull(MyDataRow("DepartmentName")) = False Then
                    y = y + 1
                    Me.Department.Items.Add(MyDataRow("DepartmentName").ToString)
                    Me.Department.Items(y).Text = MyDataRow("DepartmentName").ToString
                    Me.Department.Items(y).Value = MyDataRow("DepartmentID").ToString
                End If
            Next
            MyDataSet.Dispose()
            BizObject = Nothing
        End If
        If Me.Department.Items.Count < 1 Then
            Me.Department.Items.Add(New ListItem(" ", 0))
        End If

        ' Translation runs only on first load and only after every list is filled, so it sees the
        ' final set of controls and items.
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If

        If Not Me.Page.IsPostBack Then
            ' Called after the lists are filled and translated, so whatever it restores is applied
            ' on top of the defaults set above.
            RestoreDirtyData()
        End If

        ' The ID of the impacted area being edited comes from the session. A value of -1 is
        ' treated as an expired server license, and the message is shown by writing a client-side
        ' VBScript MsgBox into the ErrorMessage label.
        CurrentImpactedAreaID = Session("RecordLockIncidentImpactedAreaID")
        If CurrentImpactedAreaID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You Current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            ' Leaving here skips the record load, the incident counts and the grid binding, and
            ' bypasses L0 as well.
            Exit Sub
        End If
        'Load all open values.
        If (CurrentImpactedAreaID Is Nothing = False And Page.IsPostBack = False) Then

            ' Reached only on first load with an ID in the session; the caption switches to the
            ' plural form and delete is enabled because an existing record is open.
            ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Areas")
            'Open and edit an existing tickdlet.
            DeleteImpactedArea.Enabled = True
            'Connect to the database and create the object
            BizObject = CreateObject("BizClass.NET")
            ' The ID is placed into the filter and the row cap is 1, so at most one row is asked
            ' for, newest ID first.
            MyDataSet = BizObject.EAGet("ImpactedArea", "*", "ImpactedAreaID = " & CurrentImpactedAreaID, 1, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyDataRow = MyDataSet.Tables(0).Rows(0) 'It's guaranteed exactly one row by the ID (if ID > -1)
            If IsDBNull(MyDataRow("Status").ToString) = False Then
                ' Status items carry their text as value, so FindByValue matches the stored
                ' status; if none matches, IndexOf receives Nothing, returns -1 and the selection
                ' is cleared.
                Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(MyDataRow("Status").ToString))
            End If
            If IsDBNull(MyDataRow("Description").ToString) = False Then
                Description.Text = MyDataRow("Description").ToString
            End If
            'A bit of a hack to display the contents of these string fields.
            If IsDBNull(MyDataRow("CreateDate").ToString) = False Then
                CreateDate.Text = MyDataRow("CreateDate").ToString
            End If
            If IsDBNull(MyDataRow("LastModifiedBy").ToString) = False Then
                LastModifiedBy.Text = MyDataRow("LastModifiedBy").ToString
            End If
            If IsDBNull(MyDataRow("LastModifiedDate").ToString) = False Then
                LastModifiedDate.Text = MyDataRow("LastModifiedDate").ToString
            End If
            If IsDBNull(MyDataRow("Submitter").ToString) = False Then
                Submitter.Text = MyDataRow("Submitter").ToString
            End If
            If IsDBNull(MyDataRow("ImpactedAreaID").ToString) = False Then
                ' DBID shows the record's own key, read back from the row rather than from the
                ' session.
                DBID.Text = MyDataRow("ImpactedAreaID").ToString
            End If


            ' The record's stored company name is added first, ahead of the blank item and the
            ' full company list, so the stored name appears twice. The cascade below reads
            ' Company.SelectedItem to choose the business units.
            Me.Company.Items.Clear()
            If IsDBNull(MyDataRow("Company")) = False Then
                Me.Company.Items.Add(New ListItem(MyDataRow("Company").ToString, MyDataRow("Company").ToString))
            End If
            Me.Company.Items.Add(New ListItem("", ""))
            BizObject2 = CreateObject("BizClass.NET")
            MyDataSet2 = BizObject2.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyDataRow2 In MyDataSet2.Tables(0).Rows
                Me.Company.Items.Add(New ListItem(MyDataRow2("CompanyName").ToString, MyDataRow2("CompanyName").ToString))
            Next
            MyDataSet2.Dispose()
            BizObject2 = Nothing

            'Begin Validation
            Me.BusinessUnit.Items.Clear()
            If IsDBNull(MyDataRow("BusinessUnit").ToString) = False Then
                Me.BusinessUnit.Items.Add(New ListItem(MyDataRow("BusinessUnit").ToString, MyDataRow("BusinessUnit").ToString))
            End If
            ' ClauseString starts the cascade filter. A non-blank company gives a name match with
            ' single quotes doubled: O'Neil becomes CompanyName = 'O''Neil'. A blank company
            ' restricts the list to business units with no company.
            If IsNothing(Me.Company.SelectedItem) = False Then
                If Trim(Me.Company.SelectedItem.Text) <> "" Then
                    ClauseString = "CompanyName = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'"
                Else
                    ClauseString = "(CompanyID = 0 or CompanyID Is Null) "
                End If
            End If

            'Connect to the database and create the object
            BizObject2 = CreateObject("BizClass.NET")
            ' Every business unit matching the clause is listed after the stored one, and a blank
            ' item closes the list, the reverse of the initial build where the blank comes first.
            MyDataSet2 = BizObject2.EAGet("BusinessUnit", "BusinessUnitName", ClauseString, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each MyDataRow2 In MyDataSet2.Tables(0).Rows
                If IsDBNull(MyDataRow2("BusinessUnitName")) = False Then
                    Me.BusinessUnit.Items.Add(New ListItem(MyDataRow2("BusinessUnitName").ToString, MyDataRow2("BusinessUnitName").ToString))
                End If
            Next
            MyDataSet2.Dispose()
            BizObject2 = Nothing
            Me.BusinessUnit.Items.Add(New ListItem("", ""))


            ImpactedAreaSite.Items.Clear()
            If IsDBNull(MyDataRow("Site").ToString) = False Then
                ImpactedAreaSite.Items.Add(New ListItem(MyDataRow("Site").ToString, MyDataRow("Site").ToString))
            End If

            ' The clause keeps growing down the hierarchy. With company Acme and business unit
            ' East, the site query filters on CompanyName = 'Acme' And BusinessUnitName = 'East'.
            ' A blank business unit leaves the clause unchanged, so sites are then filtered by
            ' company alone.
            If IsNothing(Me.BusinessUnit.SelectedItem) = False Then
                If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then
                    ' ClauseString is empty only when no company item was selected, so the
                    ' business unit match then starts the clause on its own.
                    If Len(ClauseString) = 0 Then
                        ClauseString = " BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ClauseString = ClauseString & " And BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If

            'Connect to the database and create the object
            BizObject2 = CreateObject("BizClass.NET")
            MyDataSet2 = BizObject2.EAGet("Site", "SiteName", ClauseString, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each MyDataRow2 In MyDataSet2.Tables(0).Rows
                If IsDBNull(MyDataRow2("SiteName")) = False And IsDBNull(MyDataRow2("SiteName")) = False Then
                    ImpactedAreaSite.Items.Add(New ListItem(MyDataRow2("SiteName").ToString, MyDataRow2("SiteName").ToString))
                End If
            Next
            MyDataSet2.Dispose()
            BizObject2 = Nothing
            ImpactedAreaSite.Items.Add(New ListItem("", ""))

            Organization.Items.Clear()
            If IsDBNull(MyDataRow("Organization").ToString) = False Then
                Organization.Items.Add(New ListItem(MyDataRow("Organization").ToString, MyDataRow("Organization").ToString))
            End If
            ' Unlike business unit and site, the organization query runs only when a site item is
            ' selected; otherwise the list holds just the stored organization. Department below
            ' follows the same rule with Organization.
            If IsNothing(ImpactedAreaSite.SelectedItem) = False Then
                If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                    If Len(ClauseString) = 0 Then
                        ClauseString = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ClauseString = ClauseString & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                'Connect to the database and create the object
                BizObject2 = CreateObject("BizClass.NET")
                MyDataSet2 = BizObject2.EAGet("Organization", "OrganizationName", ClauseString, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDataRow2 In MyDataSet2.Tables(0).Rows
                    If IsDBNull(MyDataRow2("OrganizationName")) = False Then
                        Organization.Items.Add(New ListItem(MyDataRow2("OrganizationName").ToString, MyDataRow2("OrganizationName").ToString))
                    End If
                Next
                MyDataSet2.Dispose()
                BizObject2 = Nothing
                Organization.Items.Add(New ListItem("", ""))
            End If

            Me.Department.Items.Clear()
            If IsDBNull(MyDataRow("Department").ToString) = False Then
                Me.Department.Items.Add(New ListItem(MyDataRow("Department").ToString, MyDataRow("Department").ToString))
            End If
            ' By now the clause may name company, business unit and site, so departments are
            ' matched against the full chain of chosen ancestors plus the organization.
            If IsNothing(Organization.SelectedItem) = False Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(ClauseString) = 0 Then
                        ClauseString = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ClauseString = ClauseString & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                'Connect to the database and create the object
                BizObject2 = CreateObject("BizClass.NET")
                MyDataSet2 = BizObject2.EAGet("Department", "DepartmentName", ClauseString, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                For Each MyDataRow2 In MyDataSet2.Tables(0).Rows
                    If IsDBNull(MyDataRow2("DepartmentName")) = False Then
                        Me.Department.Items.Add(New ListItem(MyDataRow2("DepartmentName").ToString, MyDataRow2("DepartmentName").ToString))
                    End If
                Next
                MyDataSet2.Dispose()
                BizObject2 = Nothing
                Me.Department.Items.Add(New ListItem("", ""))
            End If

            ' The save button caption switches to its modify form. The record's DataSet is
            ' released only after all fields and lists have been read from it.
            SaveImpactedArea.Text = Application(Session("Language") & " Modify Impacted Area")
            MyDataSet.Dispose()
            BizObject = Nothing

        End If

        ' The counts need the incident being edited, taken from the session. A non-numeric value
        ' skips them all, since the ID is placed directly into each filter.
        If IsNothing(Session("RecordLockIncidentID")) = False Then
            If IsNumeric(Session("RecordLockIncidentID")) Then

                'Connect to the database and create the object to check for related attachments, worklogs, approvals, attributes, and associations.
                BizObject = CreateObject("BizClass.NET")
                '***** BEGIN WORKLOGS *****
                MyDataSet = BizObject.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & Session("RecordLockIncidentID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' Each related-record block follows one pattern. With no rows, the button keeps
                ' its existing look and text; otherwise it turns dark blue and bold and shows the
                ' count with a singular or plural caption, so 1 row gives "1 Worklog" and 3 rows
                ' give "3 Worklogs". The row cap passed is 999.
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    Worklogs.ForeColor = Drawing.Color.DarkBlue
                    Worklogs.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        Worklogs.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Worklog")
                    Else
                        Worklogs.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Worklogs")
                    End If
                End If
                MyDataSet.Dispose()
                BizObject = Nothing
                '***** END WORKLOGS *****
                '***** BEGIN Attachments *****
                BizObject = CreateObject("BizClass.NET")
                ' Attachments, approvals and request fields are matched by the module name
                ' 'Incident' and the incident ID rather than by an IncidentID column.
                MyDataSet = BizObject.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    AttachmentsButton.ForeColor = Drawing.Color.DarkBlue
                    AttachmentsButton.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        AttachmentsButton.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Attachment")
                    Else
                        AttachmentsButton.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Attachments")
                    End If
                End If
                MyDataSet.Dispose()
                BizObject = Nothing
                '***** END Attachments *****
                '***** BEGIN Approval *****
                BizObject = CreateObject("BizClass.NET")
                MyDataSet = BizObject.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    Approvals.ForeColor = Drawing.Color.DarkBlue
                    Approvals.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        Approvals.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Approval")
                    Else
                        Approvals.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Approvals")
                    End If
                End If
                MyDataSet.Dispose()
                BizObject = Nothing
                '***** END Approval *****
                '***** BEGIN Attributes *****
                BizObject = CreateObject("BizClass.NET")
                MyDataSet = BizObject.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    Attributes.ForeColor = Drawing.Color.DarkBlue
                    Attributes.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        Attributes.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Request Field")
                    Else
                        Attributes.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Request Fields")
                    End If
                End If
                MyDataSet.Dispose()
                BizObject = Nothing
                '***** END Attributes *****
                '***** BEGIN Associations (as master record) *****
                BizObject = CreateObject("BizClass.NET")
                ' Associations are counted in both directions: those where the incident is the
                ' main record and those where it is the associated one.
                MyDataSet = BizObject.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Drawing.Color.DarkBlue
                    Associations.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        Associations.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Association")
                    Else
                        Associations.Text = CType(MyDataSet.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Associations")
                    End If
                End If
                MyDataSet.Dispose()
                BizObject = Nothing
                '***** END Associations *****
            End If
        End If


        ' A new-record request clears the form after anything loaded above, and the flag is reset
        ' to "False" so the clearing happens only once.
        If Session("StartNewImpactedArea") = "True" Then
            ClearDirtyData()
            ClearFields()
            Session.Remove("StartNewImpactedArea")
            Session.Add("StartNewImpactedArea", "False")
        End If

        ' The saved page index must be set before BindData so the grid binds the page the user was
        ' on.
        If IsNothing(Session("IncidentImpactedAreaPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("IncidentImpactedAreaPageIndex")
        End If
        BindData()
        ' The highlight is applied after binding because SelectedItem only exists once the grid
        ' has rows; the stored value is a row index within the current page.
        If IsNothing(Session("HighlightedIncidentImpactedArea")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedIncidentImpactedArea")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If
' Normal completion also reaches L0, where Err.Number is 0 and nothing is shown.
L0:
        ' The thread abort raised by Response.Redirect is not reported, so a redirect never pops
        ' up an error message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub


End Class
