' Prepares the asset schedule page on each request. It turns away contact logins and expired
' sessions, then fills each drop-down list from late-bound business objects while that list is
' empty. On the first request for a locked schedule, it copies that schedule's stored fields into
' the form. Nearly all state comes from the session (login identity, language, locked asset and
' schedule IDs, grid paging), and translated captions come from Application entries keyed by
' language name plus phrase. The list fills must run before the record load, because the load
' shows stored values by rewriting the text of each list's first item and then queries dependent
' lists from that text. After the form is set, the schedule grid is bound and the related-record
' labels for the locked asset show their counts.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Configuration.ConfigurationSettings

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs in a fixed order: guards, list fills, optional reset or restore of unsaved edits,
    ''' schedule load, grid binding, then related-record counts. A license failure on the schedule
    ''' ID returns before the schedule load and everything after it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors are trapped only when the Tracing session value is the string "False". In that
        ' case any runtime error jumps to ResumeOnError at the end, and the rest of the method is
        ' skipped with no message. Any other value, including no value at all, lets errors surface
        ' normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ResumeOnError
        End If

        ' Contact logins, directory-synced or not, are sent to their console page. Redirect with
        ' one argument ends the response, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared on every request so a message set on an earlier postback is not shown again;
        ' only the license check further down may set it in this method.
        ErrorMessage.Text = ""

        ' A stored LCID of zero, or no stored LCID, leaves the session culture alone. Any other
        ' value is applied before the stored schedule's dates are turned into text further down,
        ' so that text follows the user's locale.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Me.Session.LCID = Session("LCID")
            End If
        End If

        ' When the LoggedIn flag is missing, the session has expired or never logged in, and the
        ' login page is told so through the SessionTimeout query value.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Records the return address only on the first GET and only when the referrer is another
        ' page, so postbacks and reloads of this page keep the earlier address. And and AndAlso
        ' share precedence and bind left to right, so the null test on the referrer is combined
        ' first and AndAlso then skips InStr when there is no referrer. InStr returns 0 when the
        ' text is absent, hence the < 1 test.
        If Not Page.IsPostBack = True And Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "AssetSchedule.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' Tool tips are loaded, and for non-English sessions the captions translated, only on the
        ' first GET; postbacks rely on the controls keeping what was set then.
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        ' Holds the locked asset's ID, or an empty string when no asset is locked. It is used only
        ' further down, to decide whether saved unsaved edits belong to this asset.
        Dim AssetID
        If Not IsNothing(Session("RecordLockAssetID")) Then
            AssetID = Session("RecordLockAssetID")
        Else : AssetID = ""
        End If

        Dim objBizRecordset As ADODB.Recordset
        Dim RS2 As ADODB.Recordset
        Dim objBiz
        ' Captions are looked up in Application state under the language name, a space and the
        ' phrase. For example, language "French" reads the entry "French Schedule for Asset", and
        ' the current asset's name is appended when known.
        If Not IsNothing(Session("CurrentAsset")) Then
            AssetScheduleLabel.Text = Application.Item(Session("Language") & " Schedule for Asset") & " " & Session("CurrentAsset")
        Else
            AssetScheduleLabel.Text = Application.Item(Session("Language") & " Asset Schedule")
        End If
        objBizRecordset = New ADODB.Recordset
        RS2 = New ADODB.Recordset
        ' Each list is queried only while it is empty, so a postback whose items came back with
        ' the page does not call the business object again. Status starts with two blanks: the
        ' schedule load writes the stored status into the first one, which leaves the second as
        ' the empty choice.
        If Status.Items.Count < 1 Then
            Status.Items.Add("")
            Status.Items.Add("")
            ' Late-bound COM business object created by ProgID. Each fill makes its own instance
            ' and drops it by setting the variable to Nothing once its recordset is closed.
            objBiz = CreateObject("BeldaLia.biz")
            ' Every business call on this page ends with the same triple: login type, login ID and
            ' session ID.
            objBizRecordset = objBiz.getStatusList("Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EOF right after the call means no rows, so MoveFirst is called only when a row
            ' exists. Each status name serves as both the item text and its value.
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    Status.Items.Add(New ListItem(objBizRecordset.Fields("Status").Value, objBizRecordset.Fields("Status").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        If ScheduleType.Items.Count < 1 Then
            ScheduleType.Items.Add("")
            objBiz = CreateObject("BeldaLia.biz")
            ' ScheduleType gets one blank before the names and one after them. The load further
            ' down rewrites the leading blank to the stored type, and the trailing blank stays as
            ' an empty choice at the end of the list.
            objBizRecordset = objBiz.EAGet("ScheduleType", "ScheduleType", "EAModule='Schedule'", 9999, "ScheduleType", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    ScheduleType.Items.Add(New ListItem(objBizRecordset.Fields("ScheduleType").Value, objBizRecordset.Fields("ScheduleType").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
            ScheduleType.Items.Add("")
        End If

        If ScheduleClass.Items.Count < 1 Then
            ScheduleClass.Items.Add("")
            ScheduleClass.Items.Add("")
            objBiz = CreateObject("BeldaLia.biz")
            objBizRecordset = objBiz.EAGet("Class", "Class", "EAModule='Schedule'", 9999, "Class", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    ScheduleClass.Items.Add(New ListItem(objBizRecordset.Fields("Class").Value, objBizRecordset.Fields("Class").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        If Type.Items.Count < 1 Then
            ' Type's first placeholder is a single space rather than an empty string. As with the
            ' other lists, that first item is the one the schedule load rewrites.
            Type.Items.Add(" ")
            Type.Items.Add("")
            objBiz = CreateObject("BeldaLia.biz")
            objBizRecordset = objBiz.EAGet("Type", "Type", "EAModule='Schedule'", 9999, "Type", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    Type.Items.Add(New ListItem(objBizRecordset.Fields("Type").Value, objBizRecordset.Fields("Type").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        ' Frequency and Tier1 use the same two-blank layout as Status, so the first item can take
        ' the stored value while a blank choice remains.
        If Frequency.Items.Count < 1 Then
            Frequency.Items.Add("")
            Frequency.Items.Add("")
            objBiz = CreateObject("BeldaLia.biz")
            objBizRecordset = objBiz.EAGet("Frequency", "Frequency", "EAModule='Schedule'", 9999, "Frequency", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    Frequency.Items.Add(New ListItem(objBizRecordset.Fields("Frequency").Value, objBizRecordset.Fields("Frequency").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If
        If Tier1.Items.Count < 1 Then
            Tier1.Items.Add("")
            Tier1.Items.Add("")
            ' Tier1 offers products from categorizations for assets, or with no module, that
            ' either have no company or carry a group name the login belongs to. The login ID has
            ' its quotes doubled before going into the SQL literal. The GROUP BY at the end of the
            ' filter text yields one row per product.
            objBiz = CreateObject("BeldaLia.biz")
            'Determine Category dropdown list items taken from categorizations where equal to the current company
            objBizRecordset = objBiz.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    Tier1.Items.Add(New ListItem(objBizRecordset.Fields("Product").Value, objBizRecordset.Fields("Product").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        ' These blank entries are added whenever a list is empty, before the schedule load below. They
        ' give Tier2 to Tier4 an index 0, so SelectedItem is not Nothing when its text is
        ' overwritten with the stored tier.
        If Tier2.Items.Count < 1 Then Tier2.Items.Add("")
        If Tier3.Items.Count < 1 Then Tier3.Items.Add("")
        If Tier4.Items.Count < 1 Then Tier4.Items.Add("")

        ' Here each Company item carries the company ID as its value. When a schedule is loaded
        ' further down, the list is rebuilt with company names as values instead. The filter 1=1
        ' selects every company.
        If Company.Items.Count < 1 Then
            Company.Items.Add(New ListItem("", ""))
            objBiz = CreateObject("BeldaLia.biz")
            objBizRecordset = objBiz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
                Do While objBizRecordset.EOF = False
                    Company.Items.Add(New ListItem(objBizRecordset.Fields("CompanyName").Value, objBizRecordset.Fields("CompanyID").Value))
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        Dim Counter As Integer
        ' BusinessUnit, ScheduleSite, Organization and Department are cleared and reloaded on
        ' every first request, not only when empty, and each starts with a single-space item whose
        ' value is 0.
        If Page.IsPostBack = False Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            Counter = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' Without a loaded schedule, only business units tied to no company (CompanyID 0 or
            ' null) are offered.
            objBizRecordset = objBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objBizRecordset.EOF Then
                objBizRecordset.MoveFirst()
                Do While Not objBizRecordset.EOF
                    ' Counter is the index of the item just added and moves only for rows with a
                    ' name, so Items(Counter) always targets that new item. Example: rows (A,5),
                    ' (null,6), (B,7) give items (" ",0), (A,5), (B,7); the null row leaves no
                    ' gap.
                    If Not IsDBNull(objBizRecordset.Fields("BusinessUnitName").Value) Then
                        Counter = Counter + 1
                        BusinessUnit.Items.Add(objBizRecordset.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(Counter).Text = objBizRecordset.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(Counter).Value = objBizRecordset.Fields("BusinessUnitID").Value
                    End If
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        ' Postbacks do not refill this list. If it comes back empty, one blank item with value 0
        ' is added so SelectedItem is not Nothing; the three lists below use the same guard.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items(0).Text = " "
            ScheduleSite.Items(0).Value = 0
            Counter = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' By default only sites with neither a business unit nor a company are offered.
            objBizRecordset = objBiz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objBizRecordset.EOF Then
                objBizRecordset.MoveFirst()
                Do While Not objBizRecordset.EOF
                    If Not IsDBNull(objBizRecordset.Fields("SiteName").Value) Then
                        Counter = Counter + 1
                        ScheduleSite.Items.Add(objBizRecordset.Fields("SiteName").Value)
                        ScheduleSite.Items(Counter).Text = objBizRecordset.Fields("SiteName").Value
                        ScheduleSite.Items(Counter).Value = objBizRecordset.Fields("SiteID").Value
                    End If
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        If ScheduleSite.Items.Count < 1 Then
            ScheduleSite.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            Counter = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' By default only organizations with no site, business unit or company are offered.
            objBizRecordset = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objBizRecordset.EOF Then
                objBizRecordset.MoveFirst()
                Do While Not objBizRecordset.EOF
                    If Not IsDBNull(objBizRecordset.Fields("OrganizationName").Value) Then
                        Counter = Counter + 1
                        Organization.Items.Add(objBizRecordset.Fields("OrganizationName").Value)
                        Organization.Items(Counter).Text = objBizRecordset.Fields("OrganizationName").Value
                        Organization.Items(Counter).Value = objBizRecordset.Fields("OrganizationID").Value
                    End If
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            Counter = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' By default only departments attached to none of company, business unit, site or
            ' organization are offered.
            objBizRecordset = objBiz.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objBizRecordset.EOF Then
                objBizRecordset.MoveFirst()
                Do While Not objBizRecordset.EOF
                    If Not IsDBNull(objBizRecordset.Fields("DepartmentName").Value) Then
                        Counter = Counter + 1
                        Department.Items.Add(objBizRecordset.Fields("DepartmentName").Value)
                        Department.Items(Counter).Text = objBizRecordset.Fields("DepartmentName").Value
                        Department.Items(Counter).Value = objBizRecordset.Fields("DepartmentID").Value
                    End If
                    objBizRecordset.MoveNext()
                Loop
            End If
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        ' AssignedTo holds contact IDs as both text and value, under a single-space placeholder
        ' that the schedule load rewrites. A Contact login would see only its own contact; every
        ' other login type passes the always-true filter 1=1.
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            If Session("LoginType") = "Contact" Then
                objBizRecordset = objBiz.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                'objBiz.EAGet now skips LDAP-Synced Contacts as in LDAP the user does not have access to the EA contacts table.
                objBizRecordset = objBiz.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' Sort reorders the ADO recordset by ContactID before it is read. The loop below runs
            ' even when MoveFirst was skipped, because EOF ends it at once for an empty set.
            objBizRecordset.Sort = "ContactID Asc"
            If objBizRecordset.EOF = False Then
                objBizRecordset.MoveFirst()
            End If
            Do While objBizRecordset.EOF = False
                AssignedTo.Items.Add(New ListItem(objBizRecordset.Fields("ContactID").Value))
                objBizRecordset.MoveNext()
            Loop
            objBizRecordset.Close()
            objBiz = Nothing
        End If

        ' StartNewSchedule is a one-shot flag. It is removed as soon as it is seen, StartNewAsset
        ' is set to "False", and Clear_Info runs before any saved edits or stored schedule are
        ' applied further down.
        If Session("StartNewSchedule") = "True" Then
            Session.Remove("StartNewSchedule")
            Session.Add("StartNewAsset", "False")
            Clear_Info()
        End If

        ' Unsaved edits are restored only on the first GET and only when the session's AssetID
        ' equals the locked asset's ID. For example, AssetID 42 with locked asset 42 restores
        ' them.
        If Not IsNothing(Session("AssetID")) Then
            If Not Page.IsPostBack = True And Session("AssetID") = AssetID Then
                RestoreDirtyData()
            End If
        End If

        SetLoginView()

        ' The schedule locked for editing. Nothing means a new schedule, so Remove is disabled; -1
        ' means no connector license was available.
        Dim iAssetScheduleID
        iAssetScheduleID = Session("RecordLockAssetScheduleID")
        If iAssetScheduleID Is Nothing Then
            RemoveSchedule.Enabled = False
        End If
        ' A Nothing ID compares as zero here, so only a real -1 enters. The label receives a
        ' client-side VBScript MsgBox carrying the localized license text and the session's MsgBox
        ' title, and the method returns before the record load, grid binding and counts.
        If iAssetScheduleID = -1 Then 'No available EA Connector licenses on the server
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Any locked schedule ID switches the save button to the localized Modify caption.
        If Not IsNothing(Session("RecordLockAssetScheduleID")) Then
            SaveSchedule.Text = Application.Item(Session("Language") & " Modify")
        End If
        Dim SM
        Dim BizObject
        Dim RS3 As ADODB.Recordset
        ' The stored schedule is read only on the first GET, so postbacks keep whatever the user
        ' has since changed in the controls.
        If Not iAssetScheduleID Is Nothing And Not Page.IsPostBack Then
            objBiz = CreateObject("BeldaLia.biz")
            objBizRecordset = objBiz.EAGet("Schedule", "*", "ScheduleID = '" & iAssetScheduleID & "'", 9999, "ScheduleID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not objBizRecordset.EOF Then
                ' Each field is copied only when it is not DBNull, so a null column leaves the
                ' control's existing text.
                If Not IsDBNull(objBizRecordset.Fields("ScheduleID").Value) Then DBID.Text = objBizRecordset.Fields("ScheduleID").Value
                If Not IsDBNull(objBizRecordset.Fields("CreateDate").Value) Then SubmitDate.Text = objBizRecordset.Fields("CreateDate").Value
                If Not IsDBNull(objBizRecordset.Fields("Submitter").Value) Then Submitter.Text = objBizRecordset.Fields("Submitter").Value
                If Not IsDBNull(objBizRecordset.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = objBizRecordset.Fields("LastModifiedDate").Value
                If Not IsDBNull(objBizRecordset.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = objBizRecordset.Fields("LastModifiedBy").Value
                ' A stored list value is shown by selecting the first item and overwriting its
                ' text; the value is not looked up among the loaded items. The count guards matter
                ' only if a list were still empty, because SelectedItem must exist before its text
                ' is set.
                If Not IsDbNull(objBizRecordset.Fields("ScheduleType").Value) Then
                    If Me.ScheduleType.Items.Count = 0 Then
                        Me.ScheduleType.Items.Add("")
                    End If
                    ' Example: ScheduleType ["", Weekly, Monthly, ""] with a stored value of
                    ' Monthly becomes [Monthly, Weekly, Monthly, ""] with index 0 selected.
                    Me.ScheduleType.SelectedIndex = 0
                    Me.ScheduleType.SelectedItem.Text = objBizRecordset.Fields("ScheduleType").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("Type").Value) Then
                    If Me.Type.Items.Count = 0 Then
                        Me.Type.Items.Add("")
                    End If
                    Me.Type.SelectedIndex = 0
                    Me.Type.SelectedItem.Text = objBizRecordset.Fields("Type").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("AssignedTo").Value) Then
                    If Me.AssignedTo.Items.Count = 0 Then
                        Me.AssignedTo.Items.Add("")
                    End If
                    Me.AssignedTo.SelectedIndex = 0
                    Me.AssignedTo.SelectedItem.Text = objBizRecordset.Fields("AssignedTo").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("Status").Value) Then
                    ' Status needs no count guard, because it was filled above whenever it was
                    ' empty.
                    Me.Status.SelectedIndex = 0
                    ' The first Status item was added by text alone, so its Value also reads as
                    ' the new text.
                    Me.Status.SelectedItem.Text = objBizRecordset.Fields("Status").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("Name").Value) Then Name.Text = objBizRecordset.Fields("Name").Value
                If Not IsDBNull(objBizRecordset.Fields("Description").Value) Then Description.Text = objBizRecordset.Fields("Description").Value

                If Not IsDBNull(objBizRecordset.Fields("Class").Value) Then
                    If Me.ScheduleClass.Items.Count = 0 Then
                        Me.ScheduleClass.Items.Add("")
                        Me.ScheduleClass.Items.Add("")
                    End If
                    Me.ScheduleClass.SelectedIndex = 0
                    Me.ScheduleClass.SelectedItem.Text = objBizRecordset.Fields("Class").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("ScheduleType").Value) Then
                    If Me.ScheduleType.Items.Count = 0 Then
                        Me.ScheduleType.Items.Add("")
                        Me.ScheduleType.Items.Add("")
                    End If
                    Me.ScheduleType.SelectedIndex = 0
                    Me.ScheduleType.SelectedItem.Text = objBizRecordset.Fields("ScheduleType").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("Frequency").Value) Then
                    If Me.Frequency.Items.Count = 0 Then
                        Me.Frequency.Items.Add("")
                        Me.Frequency.Items.Add("")
                    End If
                    Me.Frequency.SelectedIndex = 0
                    Me.Frequency.SelectedItem.Text = objBizRecordset.Fields("Frequency").Value
                End If
                If Not IsDBNull(objBizRecordset.Fields("Period").Value) Then Period.Text = objBizRecordset.Fields("Period").Value

                ' Tier1 must be set before the Tier2 query, which reads Tier1's selected text.
                ' When the stored Tier1 is null, that query uses whatever Tier1 shows, normally
                ' the blank first item.
                If Not IsDBNull(objBizRecordset.Fields("Tier1").Value) Then
                    If Me.Tier1.Items.Count = 0 Then
                        Me.Tier1.Items.Add("")
                        Me.Tier1.Items.Add("")
                    End If
                    Me.Tier1.SelectedIndex = 0
                    Me.Tier1.SelectedItem.Text = objBizRecordset.Fields("Tier1").Value
                End If
                'Retrieving Field Lists from EA database for the various levels of the Category
                SM = CreateObject("BeldaLia.biz")
                'Getting list of Distinct Tier2 values from the EA Database
                RS2 = SM.EASelect("Select Distinct Version FROM Categorizations " & _
                                    "WHERE (EAModule = 'Asset' or " & _
                                    "EAModule = '' or " & _
                                    "EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' " & _
                                    "ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' EASelect takes raw SQL, and Tier1's text is trimmed with its quotes doubled
                ' before it goes into the literal. The versions are appended after the blank that
                ' Tier2 already holds at index 0.
                If Not RS2.EOF Then
                    Do While Not RS2.EOF
                        Tier2.Items.Add(New ListItem(RS2.Fields("Version").Value, RS2.Fields("Version").Value))
                        RS2.MoveNext()
                    Loop
                End If
                RS2.Close()
                SM = Nothing

                ' Tier2's SelectedIndex is never set, and a drop-down list with items reports its
                ' first item as selected, so this line rewrites the blank added near the top.
                ' Example: Tier1 P1 returns V1 and V2, so Tier2 is ["", V1, V2]. A stored Tier2 of
                ' V2 makes it [V2, V1, V2], and the Tier3 query then filters on Version = 'V2'.
                If Not IsDBNull(objBizRecordset.Fields("Tier2").Value) Then
                    Me.Tier2.SelectedItem.Text = objBizRecordset.Fields("Tier2").Value
                End If

                SM = CreateObject("BeldaLia.biz")
                ' Tier3 takes the distinct platforms for the version now shown in Tier2, filtered
                ' by Version alone. Tier4 then takes the DB values for the platform shown in
                ' Tier3, so each step depends on the rewrite just before it.
                RS2 = SM.EASelect("Select DISTINCT Platform FROM Categorizations " & _
                "WHERE (EAModule = 'Asset' or " & _
                "EAModule = '' or " & _
                "EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' " & _
                "ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS2.EOF Then
                    Do While Not RS2.EOF
                        Tier3.Items.Add(New ListItem(RS2.Fields("Platform").Value, RS2.Fields("Platform").Value))
                        RS2.MoveNext()
                    Loop
                End If
                RS2.Close()
                SM = Nothing
                If Not IsDBNull(objBizRecordset.Fields("Tier3").Value) Then
                    Me.Tier3.SelectedItem.Text = objBizRecordset.Fields("Tier3").Value
                End If

                SM = CreateObject("BeldaLia.biz")
                RS2 = SM.EASelect("Select DISTINCT DB FROM Categorizations " & _
                "WHERE (EAModule = 'Asset' or " & _
                "EAModule = '' or " & _
                "EAModule is Null) AND Platform = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "' " & _
                "ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS2.EOF Then
                    Do While Not RS2.EOF
                        Tier4.Items.Add(New ListItem(RS2.Fields("DB").Value, RS2.Fields("DB").Value))
                        RS2.MoveNext()
                    Loop
                End If
                RS2.Close()
                SM = Nothing
                If Not IsDBNull(objBizRecordset.Fields("Tier4").Value) Then
                    Me.Tier4.SelectedItem.Text = objBizRecordset.Fields("Tier4").Value
                End If

                ' The stored dates and durations become text under the culture chosen at the top
                ' of the method.
                If Not IsDBNull(objBizRecordset.Fields("ScheduledStartDate").Value) Then ScheduledStartDate.Text = objBizRecordset.Fields("ScheduledStartDate").Value
                If Not IsDBNull(objBizRecordset.Fields("ScheduledEndDate").Value) Then ScheduledEndDate.Text = objBizRecordset.Fields("ScheduledEndDate").Value
                If Not IsDBNull(objBizRecordset.Fields("ScheduledDuration").Value) Then ScheduledDuration.Text = objBizRecordset.Fields("ScheduledDuration").Value
                If Not IsDBNull(objBizRecordset.Fields("ActualStartDate").Value) Then ActualStartDate.Text = objBizRecordset.Fields("ActualStartDate").Value
                If Not IsDBNull(objBizRecordset.Fields("ActualEndDate").Value) Then ActualEndDate.Text = objBizRecordset.Fields("ActualEndDate").Value
                If Not IsDBNull(objBizRecordset.Fields("ActualDuration").Value) Then ActualDuration.Text = objBizRecordset.Fields("ActualDuration").Value

                If Not IsDBNull(objBizRecordset.Fields("CreateDate").Value) Then SubmitDate.Text = objBizRecordset.Fields("CreateDate").Value
                If Not IsDBNull(objBizRecordset.Fields("Submitter").Value) Then Submitter.Text = objBizRecordset.Fields("Submitter").Value
                If Not IsDBNull(objBizRecordset.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = objBizRecordset.Fields("LastModifiedBy").Value
                If Not IsDBNull(objBizRecordset.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = objBizRecordset.Fields("LastModifiedDate").Value

                ' Remove is shown and enabled only after a stored schedule has actually been read.
                Me.RemoveSchedule.Visible = True
                Me.RemoveSchedule.Enabled = True

                RS3 = New ADODB.Recordset

                ' Company is rebuilt with names as both text and value: the stored company first,
                ' then a blank, then every company. The first item is the default selection, so
                ' SelectedItem is the stored company, or the blank when none is stored, and the
                ' lists below are filtered from it. Example: stored C1 gives [C1, "", C1, C2,
                ' ...].
                Me.Company.Items.Clear()
                If Not IsDBNull(objBizRecordset.Fields("Company").Value) Then
                    Me.Company.Items.Add(New ListItem(objBizRecordset.Fields("Company").Value, objBizRecordset.Fields("Company").Value))
                End If
                Me.Company.Items.Add(New ListItem("", ""))
                BizObject = CreateObject("BeldaLia.biz")
                RS3 = BizObject.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Do Until RS3.EOF
                    Me.Company.Items.Add(New ListItem(RS3.Fields("CompanyName").Value, RS3.Fields("CompanyName").Value))
                    RS3.MoveNext()
                Loop
                RS3.Close()
                BizObject = Nothing

                ' BusinessUnit uses the same layout: the stored unit, a blank, then the units of
                ' the selected company by name. Company always holds at least the blank item here,
                ' so its SelectedItem exists.
                Me.BusinessUnit.Items.Clear()
                If Not IsDBNull(objBizRecordset.Fields("BusinessUnit").Value) Then
                    Me.BusinessUnit.Items.Add(New ListItem(objBizRecordset.Fields("BusinessUnit").Value, objBizRecordset.Fields("BusinessUnit").Value))
                End If
                Me.BusinessUnit.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If Not Trim(Me.Company.SelectedItem.Text) = "" Then
                        BizObject = CreateObject("BeldaLia.biz")
                        RS3 = BizObject.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Me.Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Do Until RS3.EOF
                            If Not IsDBNull(RS3.Fields("BusinessUnitName").Value) Then
                                Me.BusinessUnit.Items.Add(New ListItem(RS3.Fields("BusinessUnitName").Value, RS3.Fields("BusinessUnitName").Value))
                            End If
                            RS3.MoveNext()
                        Loop
                        RS3.Close()
                        BizObject = Nothing
                    End If
                End If
                ' With no company selected, the units offered are those tied to no company, as on
                ' a new schedule.
                If Trim(Me.Company.SelectedItem.Text) = "" Then
                    BizObject = CreateObject("BeldaLia.biz")
                    RS3 = BizObject.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Do Until RS3.EOF
                        If Not IsDBNull(RS3.Fields("BusinessUnitName").Value) Then
                            Me.BusinessUnit.Items.Add(New ListItem(RS3.Fields("BusinessUnitName").Value, RS3.Fields("BusinessUnitName").Value))
                        End If
                        RS3.MoveNext()
                    Loop
                    RS3.Close()
                    BizObject = Nothing
                End If

                ' Sites come from up to two queries that both append: first the sites of the
                ' selected business unit, then the sites of the selected company that have no
                ' business unit. Example: company C1 with unit B1 lists B1's sites followed by
                ' C1's unit-less sites, while C1 with no unit lists only the latter.
                Me.ScheduleSite.Items.Clear()
                If Not IsDBNull(objBizRecordset.Fields("Site").Value) Then
                    Me.ScheduleSite.Items.Add(New ListItem(objBizRecordset.Fields("Site").Value, objBizRecordset.Fields("Site").Value))
                End If
                Me.ScheduleSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.BusinessUnit.SelectedItem) Then
                    If Not Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
                        BizObject = CreateObject("BeldaLia.biz")
                        RS3 = BizObject.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(Me.BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Do Until RS3.EOF
                            If Not IsDBNull(RS3.Fields("SiteName").Value) And Not IsDBNull(RS3.Fields("SiteName").Value) Then
                                Me.ScheduleSite.Items.Add(New ListItem(RS3.Fields("SiteName").Value, RS3.Fields("SiteName").Value))
                            End If
                            RS3.MoveNext()
                        Loop
                        RS3.Close()
                        BizObject = Nothing

                    End If
                End If
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If Not Trim(Me.Company.SelectedItem.Text) = "" Then
                        BizObject = CreateObject("BeldaLia.biz")
                        RS3 = BizObject.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Me.Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Do Until RS3.EOF
                            If Not IsDBNull(RS3.Fields("SiteName").Value) Then
                                Me.ScheduleSite.Items.Add(New ListItem(RS3.Fields("SiteName").Value, RS3.Fields("SiteName").Value))
                            End If
                            RS3.MoveNext()
                        Loop
                        RS3.Close()
                        BizObject = Nothing
                    End If
                End If
                ' Unattached sites are listed only when both company and business unit are blank.
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
                    BizObject = CreateObject("BeldaLia.biz")
                    RS3 = BizObject.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Do Until RS3.EOF
                        If Not IsDBNull(RS3.Fields("SiteName").Value) Then
                            Me.ScheduleSite.Items.Add(New ListItem(RS3.Fields("SiteName").Value, RS3.Fields("SiteName").Value))
                        End If
                        RS3.MoveNext()
                    Loop
                    RS3.Close()
                    BizObject = Nothing
                End If

                ' Organizations come from the selected site only. With a company or unit set but
                ' no site, the list holds just the stored value and the blank.
                Me.Organization.Items.Clear()
                If Not IsDBNull(objBizRecordset.Fields("Organization").Value) Then
                    Me.Organization.Items.Add(New ListItem(objBizRecordset.Fields("Organization").Value, objBizRecordset.Fields("Organization").Value))
                End If
                Me.Organization.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.ScheduleSite.SelectedItem) Then
                    If Not Trim(Me.ScheduleSite.SelectedItem.Text) = "" Then
                        BizObject = CreateObject("BeldaLia.biz")
                        RS3 = BizObject.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(Me.ScheduleSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Do Until RS3.EOF
                            If Not IsDBNull(RS3.Fields("OrganizationName").Value) Then Me.Organization.Items.Add(New ListItem(RS3.Fields("OrganizationName").Value, RS3.Fields("OrganizationName").Value))
                            RS3.MoveNext()
                        Loop
                        RS3.Close()
                        BizObject = Nothing
                    End If
                End If
                ' With company, business unit and site all blank, organizations attached to none
                ' of them are listed instead.
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(Me.ScheduleSite.SelectedItem.Text) = "" Then
                    BizObject = CreateObject("BeldaLia.biz")
                    RS3 = BizObject.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Do Until RS3.EOF
                        If Not IsDBNull(RS3.Fields("OrganizationName").Value) Then Me.Organization.Items.Add(New ListItem(RS3.Fields("OrganizationName").Value, RS3.Fields("OrganizationName").Value))
                        RS3.MoveNext()
                    Loop
                    RS3.Close()
                    BizObject = Nothing
                End If

                ' Departments follow the same rule one level down: those of the selected
                ' organization, or, when every higher level is blank, those attached to none of
                ' them.
                Me.Department.Items.Clear()
                If Not IsDBNull(objBizRecordset.Fields("Department").Value) Then
                    Me.Department.Items.Add(New ListItem(objBizRecordset.Fields("Department").Value, objBizRecordset.Fields("Department").Value))
                End If
                Me.Department.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.Organization.SelectedItem) Then
                    If Not Trim(Me.Organization.SelectedItem.Text) = "" Then
                        BizObject = CreateObject("BeldaLia.biz")
                        RS3 = BizObject.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Me.Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Do Until RS3.EOF
                            If Not IsDBNull(RS3.Fields("DepartmentName").Value) Then Me.Department.Items.Add(New ListItem(RS3.Fields("DepartmentName").Value, RS3.Fields("DepartmentName").Value))
                            RS3.MoveNext()
                        Loop
                        RS3.Close()
                        BizObject = Nothing
                    End If
                End If
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(Me.ScheduleSite.SelectedItem.Text) = "" And Trim(Me.Organization.SelectedItem.Text) = "" Then
                    BizObject = CreateObject("BeldaLia.biz")
                    RS3 = BizObject.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Do Until RS3.EOF
                        If Not IsDBNull(RS3.Fields("DepartmentName").Value) Then Me.Department.Items.Add(New ListItem(RS3.Fields("DepartmentName").Value, RS3.Fields("DepartmentName").Value))
                        RS3.MoveNext()
                    Loop
                    RS3.Close()
                    BizObject = Nothing
                End If

                ' The schedule recordset stays open through the whole rebuild because the stored
                ' values above are read from it; both branches close it.
                objBizRecordset.Close()
                objBiz = Nothing
            Else
                objBizRecordset.Close()
                objBiz = Nothing
            End If
        End If

        ' The grid's default filter, schedules attached to the locked asset, is stored only when
        ' the session has none, so a filter saved earlier is kept.
        If IsNothing(Session("AssetScheduleSearchCriteria")) Then
            Session.Add("AssetScheduleSearchCriteria", "EAModuleID = " & Session("RecordLockAssetID") & " and EAModule = 'Asset'")
        End If

        ' The saved page index is applied before BindData so the grid binds the page the user last
        ' viewed.
        If Not IsNothing(Session("AssetSchedulePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("AssetSchedulePageIndex")
        End If
        BindData()

        ' The session value is used as a row index on the bound page. The colors are applied after
        ' BindData because SelectedItem refers to a bound row.
        If Not IsNothing(Session("HighlightedAssetScheduleID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedAssetScheduleID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' Each related-record label changes only when rows exist: it turns dark blue and bold and
        ' shows the count with a singular or plural caption. Example: three license rows with
        ' language "French" give "3 " plus the Application entry "French Licenses". With zero rows
        ' a label keeps its existing text.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            'DetailsTableGrid
            Dim DetailsTable As DataSet
            DetailsTable = New DataSet
            If Not IsNothing(Session("CurrentAsset")) Then
                ' These counts come from a second business object whose EAGet returns a DataSet;
                ' only the row count of its first table is used.
                objBiz = CreateObject("BizClass.NET")
                ' Components are matched on the asset name in CurrentAsset rather than the locked
                ' ID, and rows with ComponentID 0 or less are excluded. The caption words here are
                ' not looked up per language.
                DetailsTable = objBiz.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If DetailsTable.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    If DetailsTable.Tables(0).Rows.Count = 1 Then
                        Components.Text = DetailsTable.Tables(0).Rows.Count & " Component"
                    Else
                        Components.Text = DetailsTable.Tables(0).Rows.Count & " Components"
                    End If
                End If
                DetailsTable.Dispose()
                objBiz = Nothing
            End If
            objBiz = CreateObject("BizClass.NET")
            DetailsTable = objBiz.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            objBiz = CreateObject("BizClass.NET")
            DetailsTable = objBiz.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")
                Else
                    Attributes.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            objBiz = CreateObject("BizClass.NET")
            DetailsTable = objBiz.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Finances.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Finances.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            objBiz = CreateObject("BizClass.NET")
            DetailsTable = objBiz.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            objBiz = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: rows where the asset is the source and
            ' rows where it is the associated record.
            DetailsTable = objBiz.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Associations.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            objBiz = CreateObject("BizClass.NET")
            DetailsTable = objBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

            'EntityHistory
            objBiz = CreateObject("BizClass.NET")
            ' Audit rows for the asset are matched on the ID column rather than on EAModuleID.
            DetailsTable = objBiz.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DetailsTable.Tables(0).Rows.Count > 0 Then
                Me.Audit.ForeColor = Drawing.Color.DarkBlue
                Me.Audit.Font.Bold = True
                If DetailsTable.Tables(0).Rows.Count = 1 Then
                    Me.Audit.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Me.Audit.Text = DetailsTable.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If
            DetailsTable.Dispose()
            objBiz = Nothing

        End If

' Target of the error trap set at the top. Arriving here by a jump leaves the page with whatever
' had been filled before the error.
ResumeOnError:
    End Sub

End Class
