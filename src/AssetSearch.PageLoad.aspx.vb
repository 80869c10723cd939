Partial Public Class AssetSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request. It turns callers away, fills any empty lookup list, checks the date
    ''' boxes, restores the saved search on first load, builds a SQL where-fragment from the form,
    ''' checks the advanced criteria, and binds the grid through PopulateTable. When an asset record
    ''' lock is held, it also labels the related-record buttons with counts. The error jump to
    ''' PROC_ERR is only set up when Session("Tracing") is "False"; with any other value, errors are
    ''' raised to the caller.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' Contact logins go to their own console page. Response.Redirect ends the request, so none
        ' of the search code below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' And evaluates both sides. A missing LCID key compares as 0 here, so the test is False
        ' rather than an error. Setting Session.LCID sets the culture that IsDate and CDate use
        ' further down to parse the date text.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = CInt(Session("LCID"))
        End If

        ErrorMessage.Text = ""
        CurrentSession = Request("ASP.NET_SessionID")
        Dim SelectString As String
        Dim SDString As String
        Dim EDString As String
        Dim tmpString As String
        Dim tmpDate As DateTime
        Dim counter As Integer
        Dim rs As ADODB.Recordset
        Dim Obj As Object
        Dim CriteriaString As String
        Dim ds As System.Data.DataSet
        Dim dv As DataView

        ' The access checks run in order: no session login, then an expired login, then no read
        ' permission on assets. Each check redirects and stops the page before any query runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            Response.Redirect("Contact.aspx")
        End If

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        'Populate controls
        rs = New ADODB.Recordset
        ' Each lookup list is queried only while it has no items. The Count < 1 guard keeps a list
        ' that already holds entries from being reloaded or filled twice.
        If StatusDropDownList.Items.Count < 1 Then
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.getStatusList("Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The blank first entry is selected by default. Trim of it is empty, so the criteria
            ' code below adds no status filter until the user picks a status.
            StatusDropDownList.Items.Add(" ")
            rs.Sort = "Status Asc"
            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF
                ' Null status values are skipped rather than added as list entries.
                If Not IsDBNull(rs.Fields("Status").Value) Then StatusDropDownList.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            Obj = Nothing
        End If
        ' Each entry shows "ID - Value" but submits only the ID. For example, ID 1 with value High
        ' displays "1 - High" and posts "1", which the criteria code writes unquoted as "Priority
        ' = 1".
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.getPriorityList("Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "PriorityID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    Priority.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("PriorityID").Value & " - " & rs.Fields("PriorityValue").Value, rs.Fields("PriorityID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        If Owner.Items.Count < 1 Then
            Owner.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            ' The "1=1" filter selects every contact ID, capped at the 99999-row limit passed in.
            ' Each ID is used as both text and value, which RestoreDirtyData needs to find the
            ' owner by value.
            rs = Obj.EAGet("Contact", "ContactID", "1=1", 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do While Not rs.EOF
                    Owner.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("ContactID").Value, rs.Fields("ContactID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        If Supplier.Items.Count < 1 Then
            Supplier.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do While Not rs.EOF
                    Supplier.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        ' Only distinct, non-empty, non-null locations are listed. RestoreDirtyData selects a
        ' location by its text, so it can only restore a location that still appears in this
        ' query.
        If Location.Items.Count < 1 Then
            Location.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EASelect("Select Distinct Location from Asset where Location <> '' and Not Location is Null order by Location Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                Do While Not rs.EOF
                    Location.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Location").Value, rs.Fields("Location").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        ' Lists saved criteria marked Global plus those owned by the current login. Quotes in the
        ' login ID are doubled so it stays inside the SQL string literal.
        If PreSavedCriteria.Items.Count < 1 Then
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("SearchCriteria", "Criteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = 'Asset'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Add(" ")
            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(rs.Fields("Criteria").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            Obj = Nothing
        End If
        If AssetClass.Items.Count < 1 Then
            AssetClass.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("Class", "Class", "EAModule='Asset'", 9999, "Class", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Class").Value) Then AssetClass.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Class").Value))
                    rs.MoveNext()
                Loop
                ' A count of 2 means the blank entry plus exactly one class, so that single class
                ' is preselected.
                If AssetClass.Items.Count = 2 Then AssetClass.SelectedIndex = 1
            End If
            rs.Close()
            Obj = Nothing
        End If
        If AssetType.Items.Count < 1 Then
            AssetType.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("Type", "Type", "EAModule = 'Asset'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Type").Value) Then AssetType.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Type").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Asset' union select Distinct Attribute from Attribute WHERE EAModule = 'Asset'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("AttributeName").Value, rs.Fields("AttributeName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If
        ' The list holds only a placeholder until AttributesList_SelectedIndexChanged fills it
        ' with the values of the chosen attribute.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
        ' SortOrder is filled inside the SortBy guard, so both lists are built together. Index 0
        ' is blank in each, which the grid-reset test below compares against the stored sort.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("")
            SortOrder.Items.Add("")
            SortBy.Items.Add("AssetID")
            SortBy.Items.Add("Asset")
            SortBy.Items.Add("AssetName")
            SortBy.Items.Add("Owner")
            SortBy.Items.Add("Location")
            SortBy.Items.Add("BackupAssetID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("Supplier")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 0
            SortOrder.Items.Add("Ascending")
            SortOrder.Items.Add("Descending")
            SortOrder.SelectedIndex = 0
        End If
        ' Lists every asset name with AssetID above 0 as a backup choice, using the name as both
        ' text and value.
        If BackUpDropDown.Items.Count < 1 Then
            BackUpDropDown.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("Asset", "Asset", "AssetID > 0", 9999, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Asset").Value) And Not IsDBNull(rs.Fields("Asset").Value) Then BackUpDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Asset").Value, rs.Fields("Asset").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Obj = Nothing
        End If

        ' A non-blank start date that does not parse under the session culture stops the page
        ' before any search runs. The message text comes from the Application store, keyed by the
        ' language name plus the English phrase, and is shown as a client-side VBScript MsgBox
        ' through the ErrorMessage label.
        If SDate.Text <> "" And Not IsDate(SDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is an incorrect Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If EDate.Text <> "" And Not IsDate(EDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The End Date is an incorrect Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Translation runs only on first load; it is not repeated on postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' Restoring has to come after the lists are filled, because it selects entries with
        ' FindByText and FindByValue. Against an empty list those lookups find nothing and the
        ' selection is cleared.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If

        'Frame the criteria string
        CriteriaString = ""
        ' Clauses are joined with " And ", and the first clause is written without it. Priority is
        ' numeric and goes in unquoted. Status values have their single quotes doubled.
        If Trim(Priority.SelectedItem.Value) <> "" Then
            If CriteriaString = "" Then
                CriteriaString = "Priority = " & Priority.SelectedItem.Value
            Else
                CriteriaString = CriteriaString & " And Priority = " & Priority.SelectedItem.Value
            End If
        End If
        If Trim(StatusDropDownList.SelectedItem.Value) <> "" Then
            If CriteriaString = "" Then
                CriteriaString = "Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                CriteriaString = CriteriaString & " And Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        ' The date range applies when either box is filled. A missing end falls back to the fixed
        ' late date and a missing start to the fixed early date, so a single box still gives a
        ' closed range.
        If SDate.Text <> "" Or EDate.Text <> "" Then
            If Not IsNothing(SDate) Then
                If Not IsDate(SDate.Text) And SDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is an incorrect Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            If Not IsNothing(EDate) Then
                If Not IsDate(EDate.Text) And EDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The End Date is an incorrect Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            If IsNothing(EDate) Then
                EDString = "2039-12-31 00:00:01"
            ElseIf EDate.Text = "" Then
                EDString = "2039-12-31 00:00:01"
            Else
                EDString = EDate.Text
            End If
            If IsNothing(SDate) Then
                SDString = "1990-01-01 23:59:59:"
            ElseIf SDate.Text = "" Then
                SDString = "1990-01-01 23:59:59"
            Else
                SDString = SDate.Text
            End If
            ' Both ends are rebuilt as Year-Month-Day with no zero padding: the start at 00:00:01
            ' of its day and the end at 23:59:59. For example, month 3, day 5 gives "-3-5". The
            ' criterion then covers the end day in full.
            tmpDate = CDate(SDString)
            tmpString = Year(tmpDate) & "-" & Month(tmpDate) & "-" & Day(tmpDate) & " 00:00:01"
            SDString = tmpString
            tmpDate = CDate(EDString)
            tmpString = Year(tmpDate) & "-" & Month(tmpDate) & "-" & Day(tmpDate) & " 23:59:59"
            EDString = tmpString

            If CriteriaString = "" Then
                CriteriaString = "StartDate >= '" & SDString & "' And StartDate <= '" & EDString & "'"
            Else
                CriteriaString = CriteriaString & " And StartDate >= '" & SDString & "' And StartDate <= '" & EDString & "'"
            End If
        End If
        ' Advanced text is wrapped in parentheses so its own Or terms cannot bind with earlier
        ' clauses. For example, "A Or B" after a priority filter becomes "Priority = 1 And (A Or
        ' B)".
        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If Len(CriteriaString) < 1 Then
                CriteriaString = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                CriteriaString = CriteriaString & " And (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        ' Contact logins are limited to rows whose ContactID matches their login ID.
        If Session("LoginType") = "Contact" Then
            If Len(CriteriaString) < 1 Then
                CriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else
                CriteriaString = CriteriaString & " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
        End If

        ' The grid is cleared and sent back to page 0 when the criteria changed or the sort order
        ' changed. The order is compared on its first three letters only, so "Asc" against "Des".
        ' A change of sort field also clears the grid, unless the stored field is CompanyName or
        ' the new field is Department. If GoneOut is "True", this reset is skipped.
        If Session("GoneOut") <> "True" And (Session("gbl_SearchCriteriaString") <> CriteriaString Or (Session("gbl_SortByField") <> SortBy.SelectedItem.Text And (Session("gbl_SortByField") <> "CompanyName" And SortBy.SelectedItem.Text <> "Department")) Or Not Left(Session("gbl_SortByOrder"), 3) = Left(SortOrder.SelectedItem.Text, 3)) Then
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            PageLabel1.Text = ""
            PageLabel1.Visible = False
            DataGrid1.Visible = False
        End If

        ' These one-shot flags replace the whole criteria built above with a fixed open-items
        ' filter. Each flag is then set to "False", so the next load goes back to using the form.
        If Session("OpenAssetRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                CriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                CriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If
            Session.Remove("OpenAssetRedirect")
            Session.Add("OpenAssetRedirect", "False")
        End If
        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                CriteriaString = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                CriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If

        ' The stored criteria and sort are what the reset test above compares against on the next
        ' load. GoneOut goes back to "False" so that test runs again next time. These values are
        ' written before the advanced-criteria check below, so criteria that fail the check are
        ' still stored.
        Session.Remove("gbl_SearchCriteriaString")
        Session.Add("gbl_SearchCriteriaString", CriteriaString)
        Session.Remove("gbl_SortByField")
        Session.Add("gbl_SortByField", SortBy.SelectedItem.Text)
        Session.Remove("gbl_SortByOrder")
        Session.Add("gbl_SortByOrder", SortOrder.SelectedItem.Text)
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        ' The " and 1=2" suffix makes the check query return no rows while the server still parses
        ' the where-clause. OrElse skips CheckCriteria when IsPlainCriteria already fails. On
        ' failure the message is shown and PopulateTable is not reached.
        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            SelectString = AdvancedSearchCriteria.Text & " and 1=2"
            Obj = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse Not Obj.CheckCriteria("Asset", SelectString, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' Restores the grid page kept in Session, so PopulateTable binds at that page rather than
        ' at page 0.
        If Not IsNothing(Session("AssetSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("AssetSearchDatagridPage"))
        End If

        PopulateTable()

        ' Records when these results were first shown, set only on first load.
        If Not Page.IsPostBack Then
            Session.Remove("AssetSearchResultsTimestamp")
            Session.Add("AssetSearchResultsTimestamp", Now)
        End If

        If Not Page.IsPostBack Then
            SetLoginView()
        End If

        ' The old value is removed first, so a request with no referrer leaves no LastPage entry.
        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            If Not IsNothing(Request.UrlReferrer) Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        ' When an asset record lock key is present, each related-record button is counted. A
        ' button with one or more rows turns bold dark blue and shows the count, using the
        ' singular word only for exactly 1. For example, 3 attributes give "3 " plus the
        ' translated " Attributes". A count of 0 leaves that button as it was.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            ds = New DataSet
            If Not IsNothing(Session("CurrentAsset")) Then
                Obj = CreateObject("BizClass.NET")
                ' Components are matched on CurrentAsset as a quoted string, not on the lock ID.
                ' Unlike the other buttons, their label is not looked up in the Application
                ' translations.
                ds = Obj.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If ds.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = System.Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    If ds.Tables(0).Rows.Count = 1 Then
                        Components.Text = ds.Tables(0).Rows.Count & " Component"
                    Else
                        Components.Text = ds.Tables(0).Rows.Count & " Components"
                    End If
                End If
                ds.Dispose()
                Obj = Nothing
            End If

            Obj = CreateObject("BizClass.NET")
            ' The lock ID is put into the filter unquoted, so it is treated as a numeric column
            ' value. The same holds for each count below.
            ds = Obj.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = System.Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " License")
                Else
                    Licenses.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Licenses")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ds = Obj.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attribute")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attributes")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ds = Obj.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = System.Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
                Else
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ds = Obj.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Schedule")
                Else
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Schedules")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ' Counts associations in both directions: links where this asset is the source, and
            ' links where it is the associated side.
            ds = Obj.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ds = Obj.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            Obj = Nothing

            Obj = CreateObject("BizClass.NET")
            ' Audit rows are matched on their ID column rather than EAModuleID.
            ds = Obj.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
                Else
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
                End If
            End If
            ds.Dispose()
            Obj = Nothing
        End If

' Reached both from an error and by falling through at the end. The validation exits above leave
' with Exit Sub and never get here.
PROC_ERR:
    End Sub

End Class
