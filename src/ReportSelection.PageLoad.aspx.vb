' Builds the report-selection page. It first turns away contact logins and expired sessions and
' follows any pending redirect, then fills each filter drop-down once from the EasyAccess.biz COM
' component through ADODB recordsets. On a first load with Session("RecordLockSelectedReportID")
' set, it reads that report's row and rebuilds the module, status, priority and report lists
' around it. It then enables only the filters named in the report's ReportParameters text and
' removes the saved session value of each filter that is left out. Filter values saved in Session
' are written back into their controls, the grid page index is restored, BindData is called and a
' highlighted row is recolored.
Imports ADODB

Partial Public Class ReportSelection
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike. Most steps are guarded by
    ''' Page.IsPostBack or by a list still being empty, so data is fetched once and the user's
    ''' choices are not overwritten on a postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins, plain or LDAP, are sent to the page held in Session("ConsolePage")
        ' before any other work is done.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

        ' Cleared on each request so a message script written on an earlier request is not sent
        ' again.
        ErrorMessage.Text = ""

        ' A stored non-zero culture id is applied to the session, so dates and numbers follow that
        ' locale. A missing or zero value leaves the current culture in place.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then Session.LCID = Session("LCID")

        ' A missing LoggedIn key is taken as an expired session, and the login page is told so
        ' through SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' GoToPage is a one-shot redirect request: the key is read, removed and then followed, so
        ' the next load of this page does not redirect again.
        If Not IsNothing(Session("GoToPage")) Then
            Dim strGoToPage As String
            strGoToPage = Session("GoToPage")

            ' The key must be removed before Redirect, because Redirect ends the request and
            ' nothing after it in this method runs.
            Session.Remove("GoToPage")

            Response.Redirect(strGoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' LDAP-Agent logins are never sent to the login page here, whatever StillLoggedIn returns.
        ' VB's And evaluates both sides, so StillLoggedIn is still called for them.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then Response.Redirect("Login.aspx")

        ' Only on the first load is the referring URL saved as LastPage. A postback would
        ' otherwise record this page as its own referrer.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' InitialLoad is set to "False" on every request that gets this far.
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' The console search criteria go back to Incidents only on a first load.
        If Not Page.IsPostBack Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        If Not IsNothing(Session("GoToPage")) Then
            Dim strGoToPage As String
            strGoToPage = Session("GoToPage")

            Session.Remove("GoToPage")

            Response.Redirect(strGoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' myRecordset is reused by every lookup below. Each block assigns a new recordset to it
        ' and closes it before the next block.
        Dim myRecordset As New Recordset
        Dim myResult As Object
        Dim strReportParameters As String

        ' The blank entry gives EAModule and ReportList an item 0 that later code selects and
        ' overwrites.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")
        End If

        If ReportList.Items.Count < 1 Then
            ReportList.Items.Add("")
        End If

        ' Each drop-down below follows the same pattern. It is filled only when empty, so a list
        ' kept across postbacks is not fetched again, and a single-space placeholder is added as
        ' item 0. EasyAccess.biz is then asked for one column of a table, and one item is appended
        ' per row. The placeholder matters because restoring a saved filter overwrites item 0's
        ' text.
        If ReportContactID.Items.Count < 1 Then
            ReportContactID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' EAGet takes a table, a column list, a condition, a count, a sort order, then the
            ' caller's login type, login id and session id. The condition 1=1 holds for every row,
            ' and 9999 is passed as the count. Single-report lookups further down pass 1.
            myRecordset = myResult.EAGet("Contact", _
            "ContactID", _
            "1=1", _
            9999, _
            "ContactID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            ' ADO raises an error when MoveFirst is called on an empty recordset, so it is only
            ' called when a row exists.
            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            ' An empty recordset leaves only the placeholder in the list.
            While Not myRecordset.EOF
                ReportContactID.Items.Add(myRecordset.Fields("ContactID").Value)
                myRecordset.MoveNext()
            End While

            ' The recordset is closed before the next lookup, and myResult is set to Nothing so
            ' the COM reference is dropped before CreateObject makes a new one.
            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportAssetID.Items.Count < 1 Then
            ReportAssetID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            myRecordset = myResult.EAGet("Asset", _
            "Asset", _
            "1=1", _
            9999, _
            "Asset Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportAssetID.Items.Add(myRecordset.Fields("Asset").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportComponentID.Items.Count < 1 Then
            ReportComponentID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' Components fill ReportComponentID, but the session key restored into this list later
            ' is ReportComponent.
            myRecordset = myResult.EAGet("Component", _
            "Component", _
            "1=1", _
            9999, _
            "Component Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If


            While Not myRecordset.EOF
                ReportComponentID.Items.Add(myRecordset.Fields("Component").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportCompanyID.Items.Count < 1 Then
            ReportCompanyID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' The company list shows CompanyName but is sorted by CompanyID, so names appear in id
            ' order rather than alphabetically.
            myRecordset = myResult.EAGet("Company", _
            "CompanyName", _
            "1=1", _
            9999, _
            "CompanyID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportCompanyID.Items.Add(myRecordset.Fields("CompanyName").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportAgentID.Items.Count < 1 Then
            ReportAgentID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            myRecordset = myResult.EAGet("Agents", _
            "AgentID", _
            "1=1", _
            9999, _
            "AgentID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportAgentID.Items.Add(myRecordset.Fields("AgentID").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportGroupID.Items.Count < 1 Then
            ReportGroupID.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' Group names are sorted by GroupID, not by name. The same query also fills the
            ' implementor group list below.
            myRecordset = myResult.EAGet("Groups", _
            "GroupName", _
            "1=1", _
            9999, _
            "GroupID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportGroupID.Items.Add(myRecordset.Fields("GroupName").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportImplementorGroup.Items.Count < 1 Then
            ReportImplementorGroup.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' Same table, column and order as the group list, so both drop-downs hold the same
            ' names in the same order.
            myRecordset = myResult.EAGet("Groups", _
            "GroupName", _
            "1=1", _
            9999, _
            "GroupID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportImplementorGroup.Items.Add(myRecordset.Fields("GroupName").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportProjectName.Items.Count < 1 Then
            ReportProjectName.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            myRecordset = myResult.EAGet("Project", _
            "ProjectName", _
            "1=1", _
            9999, _
            "ProjectName Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportProjectName.Items.Add(myRecordset.Fields("ProjectName").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportImplementor.Items.Count < 1 Then
            ReportImplementor.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' The implementor list uses the same agent query as ReportAgentID, so both show the
            ' same ids.
            myRecordset = myResult.EAGet("Agents", _
            "AgentID", _
            "1=1", _
            9999, _
            "AgentID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportImplementor.Items.Add(myRecordset.Fields("AgentID").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportProjectOwner.Items.Count < 1 Then
            ReportProjectOwner.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' GROUP BY is appended to the condition text, so each owner comes back once. For
            ' example, three projects with one owner give a single entry.
            myRecordset = myResult.EAGet("Project", _
            "Owner", _
            "1=1 Group by Owner", _
            9999, _
            "Owner Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ' Concatenating with an empty string turns a null owner into "", so Items.Add
                ' always receives text.
                ReportProjectOwner.Items.Add(myRecordset.Fields("Owner").Value & "")
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportStatus.Items.Count < 1 Then
            ReportStatus.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            ' getStatusList takes a module name and the three identity values. Status and priority
            ' start with the Incident lists, and a selected report with its own module replaces
            ' them further down.
            myRecordset = myResult.getStatusList("Incident", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportStatus.Items.Add(myRecordset.Fields("Status").Value)
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        If ReportPriority.Items.Count < 1 Then
            ReportPriority.Items.Add(" ")

            myResult = CreateObject("EasyAccess.biz")

            myRecordset = myResult.getPriorityList("Incident", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            ' The returned recordset is sorted before it is read, so priorities appear in
            ' ascending PriorityID order.
            myRecordset.Sort = "PriorityID Asc"

            If Not myRecordset.EOF Then
                myRecordset.MoveFirst()
            End If

            While Not myRecordset.EOF
                ReportPriority.Items.Add(New ListItem(myRecordset.Fields("PriorityID").Value))
                myRecordset.MoveNext()
            End While

            myRecordset.Close()

            myResult = Nothing
        End If

        ' Location gets an empty-string placeholder rather than a space, and its query is passed
        ' to EASelect as a complete SQL statement.
        If Location.Items.Count < 1 Then
            Location.Items.Add("")

            myResult = CreateObject("EasyAccess.biz")

            ' Blank and null locations are excluded and Distinct collapses repeats, so each
            ' location appears once, in alphabetical order.
            myRecordset = myResult.EASelect("Select Distinct Location from Asset where Location <> '' and Not Location is Null order by Location Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            ' No MoveFirst is used here; the loop reads from wherever the returned recordset is
            ' positioned.
            If Not myRecordset.EOF Then
                While Not myRecordset.EOF
                    ' Each item gets the location as both its text and its value.
                    Location.Items.Add(New ListItem(myRecordset.Fields("Location").Value, myRecordset.Fields("Location").Value))
                    myRecordset.MoveNext()
                End While
            End If

            myRecordset.Close()

            myResult = Nothing
        End If

        ' A second recordset lets myRecordset keep the report row while the status and priority
        ' lists are fetched.
        Dim myRecordset2 As New Recordset

        Dim ReportID As Object

        ' The id is placed into the condition without quotes, so it is compared as a number, and
        ' EAGet is asked for one row.
        ReportID = Session("RecordLockSelectedReportID")

        ' Only on a first load, so a postback keeps the user's current choices in these lists.
        If Not ReportID Is Nothing And Not Page.IsPostBack Then
            myResult = CreateObject("EasyAccess.biz")

            myRecordset = myResult.EAGet("Report", _
            "*", _
            "ReportID = " & ReportID, _
            1, _
            "ReportID Asc", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)

            ' When no report has this ID, the report's settings are skipped and the page goes on to
            ' restore saved filters, bind the grid and highlight.
            If myRecordset.EOF Then
                myRecordset.Close()
                myResult = Nothing
                GoTo RestoreFilters
            End If

            ' When the report names a module, item 0 of EAModule is selected and its text is
            ' replaced by the module name, so the placeholder now shows the module. Status and
            ' priority lists are then rebuilt for that module.
            If Not IsDBNull(myRecordset.Fields("EAModule").Value) Then
                EAModule.SelectedIndex = 0
                EAModule.SelectedItem.Text = myRecordset.Fields("EAModule").Value

                ReportStatus.Items.Clear()
                ReportStatus.Items.Add(" ")

                myResult = CreateObject("EasyAccess.biz")

                ' myRecordset2 is used here so that myRecordset still holds the report row whose
                ' fields are read afterwards.
                myRecordset2 = myResult.getStatusList(myRecordset.Fields("EAModule").Value, _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

                If Not myRecordset2.EOF Then
                    myRecordset2.MoveFirst()
                End If

                While Not myRecordset2.EOF
                    ReportStatus.Items.Add(myRecordset2.Fields("Status").Value)
                    myRecordset2.MoveNext()
                End While

                myRecordset2.Close()

                myResult = Nothing

                ReportPriority.Items.Clear()
                ReportPriority.Items.Add(" ")

                myResult = CreateObject("EasyAccess.biz")

                ' Unlike the first Incident load, no Sort is applied here, so priorities appear in
                ' the order getPriorityList returns them.
                myRecordset2 = myResult.getPriorityList(myRecordset.Fields("EAModule").Value, _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

                If Not myRecordset2.EOF Then
                    myRecordset2.MoveFirst()
                End If

                While Not myRecordset2.EOF
                    ReportPriority.Items.Add(myRecordset2.Fields("PriorityID").Value)
                    myRecordset2.MoveNext()
                End While

                myRecordset2.Close()

                myResult = Nothing
            End If

            ' The report list is rebuilt as the report's own name, a space entry, then every
            ' report name in the module. For example, a report named Weekly in module Change gives
            ' Weekly, " ", then each Change report name, so Weekly appears again among them.
            If Not IsDBNull(myRecordset.Fields("ReportName").Value) Then
                ReportList.Items.Clear()
                ReportList.SelectedIndex = 0
                ReportList.Items.Add(myRecordset.Fields("ReportName").Value)
                ReportList.Items.Add(" ")

                myResult = CreateObject("EasyAccess.biz")

                ' myRecordset is reassigned here, so the report row read above is no longer
                ' available, and the parameters are fetched again below. Single quotes in the
                ' module text are doubled so that a name containing one stays inside the quoted
                ' literal.
                myRecordset = myResult.EAGet("Report", _
                "ReportName", _
                "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                9999, _
                "ReportName Asc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

                ' A module with no reports ends the method here. Saved filters, the grid page
                ' index, BindData and the highlight are all skipped on this request.
                If myRecordset.EOF Then
                    myRecordset.Close()
                    myResult = Nothing
                    Exit Sub
                End If

                If Not myRecordset.EOF Then
                    myRecordset.MoveFirst()
                End If

                While Not myRecordset.EOF
                    ReportList.Items.Add(myRecordset.Fields("ReportName").Value)
                    myRecordset.MoveNext()
                End While

                myRecordset.Close()
                myResult = Nothing

                ' Item 0 is the report's own name, so this lookup by name and module returns the
                ' selected report's row with its ReportParameters.
                ReportList.SelectedIndex = 0
                myResult = CreateObject("EasyAccess.biz")

                myRecordset = myResult.EAGet("Report", _
                "*", _
                "ReportName = '" & Replace(ReportList.SelectedItem.Text, "'", "''") & "' And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                1, _
                "ReportName Asc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

                ' If that row is missing, a VBScript message box is written into ErrorMessage and
                ' the method ends without binding the grid.
                If myRecordset.EOF Then
                    myRecordset.Close()
                    myResult = Nothing
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report could not be located. Please contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If

                ' ReportParameters is plain text searched by substring. Each filter named in it
                ' has its control and label enabled. Each filter not named has its control
                ' disabled and its saved session value removed, so the restore step below cannot
                ' bring it back. A null ReportParameters leaves every control as it was.
                If Not IsDBNull(myRecordset.Fields("ReportParameters").Value) Then
                    strReportParameters = myRecordset.Fields("ReportParameters").Value

                    If InStr(strReportParameters, "ReportStartDate") > 0 Then
                        ReportStartDate.Enabled = True
                        ReportStartDateLabel.Enabled = True
                    Else
                        ReportStartDate.Enabled = False
                        Session.Remove("ReportStartDate")
                    End If

                    If InStr(strReportParameters, "ReportEndDate") > 0 Then
                        ReportEndDate.Enabled = True
                        ReportEndDateLabel.Enabled = True
                    Else
                        ReportEndDate.Enabled = False
                        Session.Remove("ReportEndDate")
                    End If

                    If InStr(strReportParameters, "ReportAssetID") > 0 Then
                        ReportAssetID.Enabled = True
                        ReportAssetIDLabel.Enabled = True
                    Else
                        ReportAssetID.Enabled = False
                        Session.Remove("ReportAssetID")
                    End If

                    ' The token ReportComponent also matches text containing ReportComponentID,
                    ' and the session key removed is ReportComponent rather than the control's
                    ' name.
                    If InStr(strReportParameters, "ReportComponent") > 0 Then
                        ReportComponentID.Enabled = True
                        ReportComponentIDLabel.Enabled = True
                    Else
                        ReportComponentID.Enabled = False
                        Session.Remove("ReportComponent")
                    End If

                    If InStr(strReportParameters, "ReportContactID") > 0 Then
                        ReportContactID.Enabled = True
                        ReportContactIDLabel.Enabled = True
                    Else
                        ReportContactID.Enabled = False
                        Session.Remove("ReportContactID")
                    End If

                    If InStr(strReportParameters, "ReportCompanyID") > 0 Then
                        ReportCompanyID.Enabled = True
                        ReportCompanyIDLabel.Enabled = True
                    Else
                        ReportCompanyID.Enabled = False
                        Session.Remove("ReportCompanyID")
                    End If

                    If InStr(strReportParameters, "ReportAgentID") > 0 Then
                        ReportAgentID.Enabled = True
                        ReportAgentIDLabel.Enabled = True
                    Else
                        ReportAgentID.Enabled = False
                        Session.Remove("ReportAgentID")
                    End If

                    If InStr(strReportParameters, "ReportGroupID") > 0 Then
                        ReportGroupID.Enabled = True
                        ReportGroupIDLabel.Enabled = True
                    Else
                        ReportGroupID.Enabled = False
                        Session.Remove("ReportGroupID")
                    End If

                    If InStr(strReportParameters, "ReportPriority") > 0 Then
                        ReportPriority.Enabled = True
                        ReportPriorityLabel.Enabled = True
                    Else
                        ReportPriority.Enabled = False
                        Session.Remove("ReportPriority")
                    End If

                    If InStr(strReportParameters, "ReportStatus") > 0 Then
                        ReportStatus.Enabled = True
                        ReportStatusLabel.Enabled = True
                    Else
                        ReportStatus.Enabled = False
                        Session.Remove("ReportStatus")
                    End If

                    ' When tier 1 is used, its list is filled with the Product values for this
                    ' module plus those with a blank or null module. The appended GROUP BY returns
                    ' each product once.
                    If InStr(strReportParameters, "ReportTier1") > 0 Then
                        ReportTier1.Enabled = True
                        ReportTier1Label.Enabled = True
                        If Not Page.IsPostBack Then
                            Dim myRecordset3 As New Recordset
                            Dim myResult2 As Object

                            myResult2 = CreateObject("EasyAccess.biz")

                            myRecordset3 = myResult2.EAGet("Categorizations", _
                            "Product", _
                            "(EAModule='" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' or EAModule = '' or EAModule is Null) Group by Product", _
                            9999, _
                            "Product Asc", _
                            Session("LoginType"), _
                            Session("LoginID"), _
                            Session.SessionID)

                            ' The list is cleared and given an empty item 0, so the products
                            ' replace whatever it held before.
                            ReportTier1.Items.Clear()
                            ReportTier1.Items.Add("")

                            If Not myRecordset3.EOF Then
                                myRecordset3.MoveFirst()
                            End If

                            While Not myRecordset3.EOF
                                ReportTier1.Items.Add(myRecordset3.Fields("Product").Value)
                                myRecordset3.MoveNext()
                            End While

                            myRecordset3.Close()

                            myResult2 = Nothing
                        End If
                    Else
                        ReportTier1.Enabled = False
                        Session.Remove("ReportTier1")
                    End If

                    If InStr(strReportParameters, "ReportTier2") > 0 Then
                        ReportTier2.Enabled = True
                        ReportTier2Label.Enabled = True
                    Else
                        ReportTier2.Enabled = False
                        Session.Remove("ReportTier2")
                    End If

                    If InStr(strReportParameters, "ReportTier3") > 0 Then
                        ReportTier3.Enabled = True
                        ReportTier3Label.Enabled = True
                    Else
                        ReportTier3.Enabled = False
                        Session.Remove("ReportTier3")
                    End If

                    If InStr(strReportParameters, "ReportTier4") > 0 Then
                        ReportTier4.Enabled = True
                        ReportTier4Label.Enabled = True
                    Else
                        ReportTier4.Enabled = False
                        Session.Remove("ReportTier4")
                    End If

                    If InStr(strReportParameters, "ReportProblemID") > 0 Then
                        ReportProblemID.Enabled = True
                        ReportProblemIDLabel.Enabled = True
                    Else
                        ReportProblemID.Enabled = False
                        Session.Remove("ReportProblemID")
                    End If

                    If InStr(strReportParameters, "ReportKnownErrorID") > 0 Then
                        ReportKnownErrorID.Enabled = True
                        ReportKnownErrorIDLabel.Enabled = True
                    Else
                        ReportKnownErrorID.Enabled = False
                        Session.Remove("ReportKnownErrorID")
                    End If

                    If InStr(strReportParameters, "ReportProjectName") > 0 Then
                        ReportProjectName.Enabled = True
                        ReportProjectNameLabel.Enabled = True
                    Else
                        ReportProjectName.Enabled = False
                        Session.Remove("ReportProjectName")
                    End If

                    If InStr(strReportParameters, "ReportProjectItem") > 0 Then
                        ReportProjectItem.Enabled = True
                        ReportProjectItemLabel.Enabled = True
                    Else
                        ReportProjectItem.Enabled = False
                        Session.Remove("ReportProjectItem")
                    End If

                    If InStr(strReportParameters, "ReportChangeID") > 0 Then
                        ReportChangeID.Enabled = True
                        ReportChangeIDLabel.Enabled = True
                    Else
                        ReportChangeID.Enabled = False
                        Session.Remove("ReportChangeID")
                    End If

                    If InStr(strReportParameters, "ReportTaskID") > 0 Then
                        ReportTaskID.Enabled = True
                        ReportTaskIDLabel.Enabled = True
                    Else
                        ReportTaskID.Enabled = False
                        Session.Remove("ReportTaskID")
                    End If

                    If InStr(strReportParameters, "ReportImplementorGroup") > 0 Then
                        ReportImplementorGroup.Enabled = True
                        ReportImplementorGroupLabel.Enabled = True
                    Else
                        ReportImplementorGroup.Enabled = False
                        Session.Remove("ReportImplementorGroup")
                    End If

                    ' "ReportImplementorGroup" is taken out before this substring test, so a report
                    ' that lists only the group filter does not enable this one.
                    If InStr(Replace(strReportParameters, "ReportImplementorGroup", ""), "ReportImplementor") > 0 Then
                        ReportImplementor.Enabled = True
                        ReportImplementorLabel.Enabled = True
                    Else
                        ReportImplementor.Enabled = False
                        Session.Remove("ReportImplementor")
                    End If

                    ' The Location control is governed by the ReportAssetLocation token and the
                    ' session key of the same name.
                    If InStr(strReportParameters, "ReportAssetLocation") > 0 Then
                        Location.Enabled = True
                        ReportLocationLabel.Enabled = True
                    Else
                        Location.Enabled = False
                        Session.Remove("ReportAssetLocation")
                    End If

                    If InStr(strReportParameters, "ReportProjectOwner") > 0 Then
                        ReportProjectOwner.Enabled = True
                        ReportProjectOwnerLabel.Enabled = True
                    Else
                        ReportProjectOwner.Enabled = False
                        Session.Remove("ReportProjectOwner")
                    End If
                End If

                myRecordset.Close()
                myResult = Nothing
            End If
        End If

' On a first load, each saved filter found in Session is written back and re-enables its control
' and label. This runs after the parameter checks, so keys removed there stay unrestored.
' Drop-downs keep their items: item 0 is selected and its text replaced by the saved value. For
' example, Session("ReportStatus") = "Open" makes the space placeholder display Open.
RestoreFilters:
        If Not IsNothing(Session("ReportStartDate")) And Not Page.IsPostBack Then
            ReportStartDate.Enabled = True
            ReportStartDateLabel.Enabled = True
            ReportStartDate.Text = Session("ReportStartDate")
        End If

        If Not IsNothing(Session("ReportEndDate")) And Not Page.IsPostBack Then
            ReportEndDate.Enabled = True
            ReportEndDateLabel.Enabled = True
            ReportEndDate.Text = Session("ReportEndDate")
        End If

        If Not IsNothing(Session("ReportAssetID")) And Not Page.IsPostBack Then
            ReportAssetID.Enabled = True
            ReportAssetIDLabel.Enabled = True
            ReportAssetID.SelectedIndex = 0
            ReportAssetID.SelectedItem.Text = Session("ReportAssetID")
        End If

        If Not IsNothing(Session("ReportComponent")) And Not Page.IsPostBack Then
            ReportComponentID.Enabled = True
            ReportComponentIDLabel.Enabled = True
            ReportComponentID.SelectedIndex = 0
            ReportComponentID.SelectedItem.Text = Session("ReportComponent")
        End If

        If Not IsNothing(Session("ReportContactID")) And Not Page.IsPostBack Then
            ReportContactID.Enabled = True
            ReportContactIDLabel.Enabled = True
            ReportContactID.SelectedIndex = 0
            ReportContactID.SelectedItem.Text = Session("ReportContactID")
        End If

        If Not IsNothing(Session("ReportCompanyID")) And Not Page.IsPostBack Then
            ReportCompanyID.Enabled = True
            ReportCompanyIDLabel.Enabled = True
            ReportCompanyID.SelectedIndex = 0
            ReportCompanyID.SelectedItem.Text = Session("ReportCompanyID")
        End If

        If Not IsNothing(Session("ReportAgentID")) And Not Page.IsPostBack Then
            ReportAgentID.Enabled = True
            ReportAgentIDLabel.Enabled = True
            ReportAgentID.SelectedIndex = 0
            ReportAgentID.SelectedItem.Text = Session("ReportAgentID")
        End If

        If Not IsNothing(Session("ReportGroupID")) And Not Page.IsPostBack Then
            ReportGroupID.Enabled = True
            ReportGroupIDLabel.Enabled = True
            ReportGroupID.SelectedIndex = 0
            ReportGroupID.SelectedItem.Text = Session("ReportGroupID")
        End If

        If Not IsNothing(Session("ReportPriority")) And Not Page.IsPostBack Then
            ReportPriority.Enabled = True
            ReportPriorityLabel.Enabled = True
            ReportPriority.SelectedIndex = 0
            ReportPriority.SelectedItem.Text = Session("ReportPriority")
        End If

        If Not IsNothing(Session("ReportStatus")) And Not Page.IsPostBack Then
            ReportStatus.Enabled = True
            ReportStatusLabel.Enabled = True
            ReportStatus.SelectedIndex = 0
            ReportStatus.SelectedItem.Text = Session("ReportStatus")
        End If

        If Not IsNothing(Session("ReportTier1")) And Not Page.IsPostBack Then
            ReportTier1.Enabled = True
            ReportTier1Label.Enabled = True
            ReportTier1.SelectedIndex = 0
            ReportTier1.SelectedItem.Text = Session("ReportTier1")
        End If

        If Not IsNothing(Session("ReportTier2")) And Not Page.IsPostBack Then
            ReportTier2.Enabled = True
            ReportTier2Label.Enabled = True
            ReportTier2.SelectedIndex = 0
            ReportTier2.SelectedItem.Text = Session("ReportTier2")
        End If

        If Not IsNothing(Session("ReportTier3")) And Not Page.IsPostBack Then
            ReportTier3.Enabled = True
            ReportTier3Label.Enabled = True
            ReportTier3.SelectedIndex = 0
            ReportTier3.SelectedItem.Text = Session("ReportTier3")
        End If

        If Not IsNothing(Session("ReportTier4")) And Not Page.IsPostBack Then
            ReportTier4.Enabled = True
            ReportTier4Label.Enabled = True
            ReportTier4.SelectedIndex = 0
            ReportTier4.SelectedItem.Text = Session("ReportTier4")
        End If

        ' Problem, known error, change and task filters are text boxes, so the saved value goes
        ' straight into Text instead of item 0.
        If Not IsNothing(Session("ReportProblemID")) And Not Page.IsPostBack Then
            ReportProblemID.Enabled = True
            ReportProblemIDLabel.Enabled = True
            ReportProblemID.Text = Session("ReportProblemID")
        End If

        If Not IsNothing(Session("ReportKnownErrorID")) And Not Page.IsPostBack Then
            ReportKnownErrorID.Enabled = True
            ReportKnownErrorIDLabel.Enabled = True
            ReportKnownErrorID.Text = Session("ReportKnownErrorID")
        End If

        If Not IsNothing(Session("ReportChangeID")) And Not Page.IsPostBack Then
            ReportChangeID.Enabled = True
            ReportChangeIDLabel.Enabled = True
            ReportChangeID.Text = Session("ReportChangeID")
        End If

        If Not IsNothing(Session("ReportTaskID")) And Not Page.IsPostBack Then
            ReportTaskID.Enabled = True
            ReportTaskIDLabel.Enabled = True
            ReportTaskID.Text = Session("ReportTaskID")
        End If

        If Not IsNothing(Session("ReportProjectName")) And Not Page.IsPostBack Then
            ReportProjectName.Enabled = True
            ReportProjectNameLabel.Enabled = True
            ReportProjectName.SelectedIndex = 0
            ReportProjectName.SelectedItem.Text = Session("ReportProjectName")
        End If

        If Not IsNothing(Session("ReportProjectItem")) And Not Page.IsPostBack Then
            ReportProjectItem.Enabled = True
            ReportProjectItemLabel.Enabled = True
            ReportProjectItem.SelectedIndex = 0
            ReportProjectItem.SelectedItem.Text = Session("ReportProjectItem")
        End If

        If Not IsNothing(Session("ReportImplementorGroup")) And Not Page.IsPostBack Then
            ReportImplementorGroup.Enabled = True
            ReportImplementorGroupLabel.Enabled = True
            ReportImplementorGroup.SelectedIndex = 0
            ReportImplementorGroup.SelectedItem.Text = Session("ReportImplementorGroup")
        End If

        If Not IsNothing(Session("ReportImplementor")) And Not Page.IsPostBack Then
            ReportImplementor.Enabled = True
            ReportImplementorLabel.Enabled = True
            ReportImplementor.SelectedIndex = 0
            ReportImplementor.SelectedItem.Text = Session("ReportImplementor")
        End If

        ' Location's saved value is kept under the ReportAssetLocation key.
        If Not IsNothing(Session("ReportAssetLocation")) And Not Page.IsPostBack Then
            Location.Enabled = True
            ReportLocationLabel.Enabled = True
            Location.SelectedIndex = 0
            Location.SelectedItem.Text = Session("ReportAssetLocation")
        End If

        If Not IsNothing(Session("ReportProjectOwner")) And Not Page.IsPostBack Then
            ReportProjectOwner.Enabled = True
            ReportProjectOwnerLabel.Enabled = True
            ReportProjectOwner.SelectedIndex = 0
            ReportProjectOwner.SelectedItem.Text = Session("ReportProjectOwner")
        End If

        ' The stored page index is set before BindData so the grid binds and renders that page.
        If Not IsNothing(Session("ReportSelectionPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ReportSelectionPageIndex")
        End If

        ' BindData runs on every request that reaches this point, postbacks included.
        BindData()

        ' The stored value is used as a row index within the current grid page. It is applied
        ' after BindData so that the row exists, and the row is then shown grey with white text.
        If Not IsNothing(Session("HighlightedSelectedReportID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedSelectedReportID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' This exit keeps the normal path from falling into ErrorHandler, which shows a message and
        ' ends the method.
        Exit Sub
ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, which would
        ' otherwise land here. It is passed over so a redirect does not show the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report Selection page could not be loaded. Please contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
