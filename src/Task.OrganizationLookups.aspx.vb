Imports System.Data.OleDb
Imports System.DBNull
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.HttpContext

Partial Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Opens the asset page for the asset chosen in AssetDropDownList. After a trace and a
    ''' read-permission check on Asset, it saves pending edits, looks up the asset's ID by its exact
    ''' name and leaves that ID in the RecordLockAssetID session value for Asset.aspx. With no asset
    ''' chosen it removes that value, so the page opens without one.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Unlike the other handlers, errors here are trapped whatever the Tracing setting. Any
        ' failure ends at Button8_Click_Error and the user stays on this page with no redirect.
        On Error GoTo Button8_Click_Error

        ' The trace call runs for every Tracing value except exactly "False", including a missing
        ' one.
        If Session("Tracing") = "False" Then
        Else
            CreateObject("EasyAccess.biz").EATrace(Now, Session("OwnerName"), Session.SessionID, "Biz", Request.ServerVariables.Item("SCRIPT_NAME"), "sub Button8_Click", "", "Calling Task Asset")
        End If

        ' Quotes in the login ID are doubled before it is passed, so O'Neil goes as O''Neil. On
        ' denial the message is a client-side script block written into ErrorMessage, with its
        ' text looked up in Application state under the language prefix plus the English sentence.
        ' Exit Sub then skips the save and the redirect.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim AssetID As Long
        Dim AssetsCreated As Object
        Dim rs As New ADODB.Recordset

        SaveDirtyData()

        ' AndAlso stops the Text read when nothing is selected. A blank or whitespace-only entry
        ' falls to the Else branch.
        If Not IsNothing(AssetDropDownList.SelectedItem) AndAlso Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
            If Not IsNothing(AssetDropDownList.SelectedItem) Then
                AssetsCreated = CreateObject("EasyAccess.biz")

                ' Asks for at most one row ordered by AssetID descending, so when several assets
                ' share a name the highest ID wins.
                rs = AssetsCreated.EAGet("Asset", "AssetID", "Asset = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'", 1, "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' When no row matches or the ID is null, AssetID keeps its default of 0, and that
                ' 0 is still stored in session below.
                If Not rs.EOF Then
                    rs.MoveFirst()
                    If Not IsDBNull(rs.Fields("AssetID").Value) Then
                        AssetID = rs.Fields("AssetID").Value
                    End If
                End If

                rs.Close()

                AssetsCreated = Nothing

                ' Remove before Add keeps one entry per key. The ID must be stored before the
                ' redirect, because Response.Redirect ends the request.
                Session.Remove("RecordLockAssetID")
                Session.Add("RecordLockAssetID", AssetID)
                Response.Redirect("Asset.aspx")
            End If
        Else
            Session.Remove("RecordLockAssetID")
            Response.Redirect("Asset.aspx")
        End If

Button8_Click_Error:

    End Sub

    ''' <summary>
    ''' Opens the business unit page. When a unit is picked, it stores a Like search pattern and
    ''' looks up the unit's ID, also filtering by company when one is chosen. In every case it marks
    ''' the target page as not on its first load, saves pending edits and redirects.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        On Error GoTo Button3_Click_Error

        If Session("Tracing") = "False" Then
        Else
            CreateObject("EasyAccess.biz").EATrace(Now, Session("OwnerName"), Session.SessionID, "Biz", Request.ServerVariables.Item("SCRIPT_NAME"), "sub Button3_Click", "", "Calling Task Business Unit")
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim rs As New ADODB.Recordset
        Dim BusinessUnitsCreated As Object
        Dim BusinessUnitID As Long
        Dim WhereClause As String

        ' Only an entry of exactly one space counts as no unit. An empty string passes this test
        ' but then adds nothing to the where clause below.
        If BusinessUnit.SelectedItem.Text <> " " Then

            Session.Remove("BusinessUnitSearchCriteria")
            ' The stored criterion wraps the name in % wildcards, so North becomes
            ' BusinessUnitName Like '%North%'.
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

            rs = New ADODB.Recordset

            ' The where clause is built one filter at a time. Each later filter checks Len to
            ' choose between starting the clause and appending with "and". For example, company
            ' Acme and unit North give " CompanyName = 'Acme' and BusinessUnitName = 'North'".
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            BusinessUnitsCreated = CreateObject("EasyAccess.biz")

            ' Up to 9999 rows in name order are requested, but only the first row's ID is kept. If
            ' none match, RecordLockBusinessUnitID keeps whatever value it already had.
            rs = BusinessUnitsCreated.EAGet("BusinessUnit", "BusinessUnitID", WhereClause, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                BusinessUnitID = rs.Fields("BusinessUnitID").Value
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
            End If

            rs.Close()

            BusinessUnitsCreated = Nothing

        End If

        ' This flag is stored as Boolean False, not as the "True"/"False" strings used for the
        ' other session flags.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        SaveDirtyData()

        Response.Redirect("BusinessUnit.aspx")

Button3_Click_Error:

    End Sub

    ''' <summary>
    ''' Opens the site page in the same way as the business unit handler. The site filter is added
    ''' after company and business unit, the first matching ID goes into RecordLockSiteID and a Like
    ''' pattern on the site name goes into SiteSearchCriteria.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error GoTo Button4_Click_Error

        If Session("Tracing") = "False" Then
        Else
            CreateObject("EasyAccess.biz").EATrace(Now, Session("OwnerName"), Session.SessionID, "Biz", Request.ServerVariables.Item("SCRIPT_NAME"), "sub Button4_Click", "", "Calling Task Site")
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        Dim SiteID As Long
        Dim WhereClause As String
        Dim rs As New ADODB.Recordset
        Dim SelectedSite As String
        Dim SitesCreated As Object

        If TaskSite.SelectedItem.Text <> " " Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' When neither company nor business unit is chosen, the clause starts with SiteName
            ' and no leading space. The resulting filter is the same.
            If Trim(TaskSite.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "SiteName  = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "%'")

            SelectedSite = TaskSite.SelectedItem.Text

            SitesCreated = CreateObject("EasyAccess.biz")

            ' Only the first row is used. With no match, the earlier RecordLockSiteID value stays
            ' in session.
            rs = SitesCreated.EAGet("Site", "SiteID", WhereClause, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                SiteID = rs.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", SiteID)
            End If

            rs.Close()

            SitesCreated = Nothing
        End If

        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)
        SaveDirtyData()

        Response.Redirect("Site.aspx")

Button4_Click_Error:

    End Sub

    ''' <summary>
    ''' Opens the organization page. The where clause combines company, business unit, site and
    ''' organization in that order. Only the first matching OrganizationID is kept in
    ''' RecordLockOrganizationID, and a Like pattern on the organization name goes into
    ''' OrganizationSearchCriteria.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error GoTo Button5_Click_Error

        If Session("Tracing") = "False" Then
        Else
            CreateObject("EasyAccess.biz").EATrace(Now, Session("OwnerName"), Session.SessionID, "Biz", Request.ServerVariables.Item("SCRIPT_NAME"), "sub Button5_Click", "", "Calling Task Organization")
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        Dim rs As New ADODB.Recordset
        Dim OrganizationID As Long
        Dim OrganizationsCreated As Object
        Dim WhereClause As String
        Dim SelectedOrganization As String

        If Organization.SelectedItem.Text <> " " Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(TaskSite.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "SiteName  = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' This filter joins with "And" where the others use "and". SQL keywords ignore case,
            ' so the clause means the same.
            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

            SelectedOrganization = Organization.SelectedItem.Text

            OrganizationsCreated = CreateObject("EasyAccess.biz")

            rs = OrganizationsCreated.EAGet("Organization", "OrganizationID", WhereClause, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                ' With no matching row, the redirect still happens and Organization.aspx sees
                ' whatever ID was left in session earlier.
                OrganizationID = rs.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", OrganizationID)
            End If

            rs.Close()

            OrganizationsCreated = Nothing
        End If

        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)
        SaveDirtyData()

        Response.Redirect("Organization.aspx")

Button5_Click_Error:

    End Sub

End Class
