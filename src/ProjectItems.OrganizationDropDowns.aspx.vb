' Runs the cascading organisation drop-downs and the reset action on the project items page. Each
' SelectedIndexChanged handler reads the selection of one level, refills the next level (business
' unit, then site, then organization, then department) through EasyAccess.biz EAGet calls, and
' resets every level below it. The department handler instead fills AssignedTo with matching
' contacts and non-absent agents. Every handler expects the levels above it to already have a
' selected item, and each filter matches on the visible name, not the ID. ClearItem wipes the form
' and its session keys, then reloads the page.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Caching
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ADODB

Partial Class ProjectItems
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills SiteDropDown with the sites of the chosen business unit, then empties Organization and
    ''' Department so nothing below stays stale.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' When Session Tracing is exactly "False", any runtime error jumps to ErrHandler at the
        ' end and the handler stops quietly partway; any other value lets the error surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objRs As New ADODB.Recordset
        Dim objRs1, bizObject As Object
        ' intCount is the list index of the last added item; it starts at 0 because the blank
        ' placeholder always takes index 0.
        Dim intCount As Object = 0
        Dim strBusiness As String = BusinessUnit.SelectedItem.Text
        ' A blank business unit leaves only the placeholder, whose value is 0.
        If Trim(strBusiness) = "" Then
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items.Item(0).Text = " "
            SiteDropDown.Items.Item(0).Value = 0
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) And Trim(strBusiness) <> "" Then
            Dim strBusinessID As String = ""

            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items.Item(0).Text = " "
            SiteDropDown.Items.Item(0).Value = 0

            intCount = 0

            bizObject = CreateObject("EasyAccess.biz")
            ' Single quotes in the name are doubled for the SQL literal, so O'Neil becomes
            ' O''Neil; the filter is on BusinessUnitName, so the match is by text rather than by
            ' ID.
            objRs1 = bizObject.EAGet("Site", "SiteID, SiteName", "BusinessUnitName = '" & Replace(Trim(strBusiness), "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRs = CType(objRs1, ADODB.Recordset)
            If Not objRs.EOF Then
                objRs.MoveFirst()
                Do While Not objRs.EOF
                    ' Rows with a null name are skipped without advancing intCount, so rows A,
                    ' null, B give items " ", A, B, with B at index 2 and carrying its own SiteID.
                    If Not IsDBNull(objRs.Fields("SiteName").Value) Then ' Workaround for "SSchema zit fout in elkaar"
                        intCount = intCount + 1
                        SiteDropDown.Items.Add(objRs.Fields("SiteName").Value)
                        SiteDropDown.Items.Item(intCount).Text = objRs.Fields("SiteName").Value
                        SiteDropDown.Items.Item(intCount).Value = objRs.Fields("SiteID").Value
                    End If
                    objRs.MoveNext()
                Loop
            End If
            ' The recordset is closed on every non-blank path, even when no rows came back.
            objRs.Close()
            bizObject = Nothing
        End If

        ' These resets run for blank and non-blank selections alike, so a business unit change
        ' always drops the organization and department choices.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        Department.Items.Item(0).Value = 0
ErrHandler:
    End Sub

    ''' <summary>
    ''' Refills Organization for the chosen site and always empties Department; unlike the other
    ''' handlers it has no login check.
    ''' </summary>
    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Dim objRs As New ADODB.Recordset
        Dim objRs1, bizObject As Object
        Dim intCount As Object = 0
        Dim strSite As String = SiteDropDown.SelectedItem.Text
        ' The guard tests only the item's Text, so the handler relies on SiteDropDown having a
        ' selected item.
        If Not IsNothing(SiteDropDown.SelectedItem.Text) And Trim(strSite) <> "" Then

            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items.Item(0).Text = " "
            Organization.Items.Item(0).Value = 0

            intCount = 0
            bizObject = CreateObject("EasyAccess.biz")
            objRs1 = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "SiteName = '" & Replace(Trim(strSite), "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRs = CType(objRs1, ADODB.Recordset)
            If Not objRs.EOF Then
                objRs.MoveFirst()
                Do While Not objRs.EOF
                    If Not IsDBNull(objRs.Fields("OrganizationName").Value) Then ' Workaround for "SSchema zit fout in elkaar"
                        intCount = intCount + 1
                        Organization.Items.Add(objRs.Fields("OrganizationName").Value)
                        Organization.Items.Item(intCount).Text = objRs.Fields("OrganizationName").Value
                        Organization.Items.Item(intCount).Value = objRs.Fields("OrganizationID").Value
                    End If
                    objRs.MoveNext()
                Loop
            End If
            objRs.Close()
            bizObject = Nothing
        End If
        ' A blank site leaves a placeholder whose value is the empty string, not the 0 used when a
        ' site is chosen.
        If Trim(strSite) = "" Then
            Organization.Items.Clear()
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
        End If

        ' Department is emptied on every site change, but AssignedTo is left as it was.
        Department.Items.Clear()
        Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
ErrHandler:
    End Sub

    ''' <summary>
    ''' Refills Department for the chosen organization, using the same placeholder-then-rows pattern
    ''' as the site handler.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objRs As New ADODB.Recordset
        Dim objRs1, bizObject As Object
        Dim intCount As Object = 0
        Dim strOrganization As String = Organization.SelectedItem.Text
        If Not IsNothing(Organization.SelectedItem.Text) And Trim(strOrganization) <> "" Then

            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items.Item(0).Text = " "
            Department.Items.Item(0).Value = 0

            intCount = 0
            bizObject = CreateObject("EasyAccess.biz")
            objRs1 = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationName = '" & Replace(Trim(strOrganization), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRs = CType(objRs1, ADODB.Recordset)
            If Not objRs.EOF Then
                objRs.MoveFirst()
                Do While Not objRs.EOF
                    If Not IsDBNull(objRs.Fields("DepartmentName").Value) Then ' Workaround for "SSchema zit fout in elkaar"
                        intCount = intCount + 1
                        Department.Items.Add(objRs.Fields("DepartmentName").Value)
                        Department.Items.Item(intCount).Text = objRs.Fields("DepartmentName").Value
                        Department.Items.Item(intCount).Value = objRs.Fields("DepartmentID").Value
                    End If
                    objRs.MoveNext()
                Loop
            End If
            objRs.Close()
            bizObject = Nothing
        End If
        ' A blank organization leaves a single empty item with an empty value; AssignedTo is not
        ' touched here.
        If Trim(strOrganization) = "" Then
            Department.Items.Clear()
            Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
        End If

ErrHandler:
    End Sub

    ''' <summary>
    ''' Builds the AssignedTo list from the full chain of selections, so it needs a selected item in
    ''' Company, BusinessUnit, SiteDropDown, Organization and Department.
    ''' </summary>
    Private Sub Department_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objRs As New ADODB.Recordset
        Dim objRs1, bizObject As Object
        Dim intCount As Object = 0
        Dim strBusiness As String = BusinessUnit.SelectedItem.Text
        Dim strCompany As String = Company.SelectedItem.Text
        Dim strOrganization, strSite As String
        strSite = SiteDropDown.SelectedItem.Text
        strOrganization = Organization.SelectedItem.Text
        Dim strDepartment As String = Department.SelectedItem.Text
        ' AssignedTo is rebuilt from scratch on each department change; a blank department leaves
        ' only the placeholder.
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items.Item(0).Text = " "
        If Not IsNothing(Department.SelectedItem) And Trim(strDepartment) <> "" Then

            intCount = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Company must match exactly. Each of the other four levels either matches or is NULL,
            ' so a contact with no SiteName still qualifies for any site. Only the company name is
            ' trimmed.
            objRs1 = bizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Trim(strCompany), "'", "''") & "' and (BusinessUnitName = '" & Replace(strBusiness, "'", "''") & "' OR BusinessUnitName IS NULL )and (SiteName = '" & Replace(strSite, "'", "''") & "'OR SiteName IS NULL) and (OrganizationName = '" & Replace(strOrganization, "'", "''") & "' OR OrganizationName IS NULL) and (DepartmentName = '" & Replace(strDepartment, "'", "''") & "' OR DepartmentName IS NULL)", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objRs = CType(objRs1, ADODB.Recordset)
            If Not objRs.EOF Then
                objRs.MoveFirst()
                Do While Not objRs.EOF
                    If Not IsDBNull(objRs.Fields("ContactID").Value) Then
                        intCount = intCount + 1
                        ' Items are added with text only, so each item's Value falls back to the
                        ' ContactID text.
                        AssignedTo.Items.Add(objRs.Fields("ContactID").Value)
                        AssignedTo.Items.Item(intCount).Text = objRs.Fields("ContactID").Value
                    End If
                    objRs.MoveNext()
                Loop
            End If
            objRs.Close()
            bizObject = Nothing

            Dim objData As System.Data.DataSet = New System.Data.DataSet
            Dim lDrCollect As System.Data.DataRow
            ' The empty item sits between the contacts and the agents, so contacts C1 and C2 plus
            ' agent A1 give " ", C1, C2, "", A1.
            AssignedTo.Items.Add("")
            ' This component returns a DataSet, not a recordset, so rows are read from its first
            ' table; only agents whose status is not Absent are listed.
            bizObject = CreateObject("BizClass.NET")
            objData = bizObject.EAGet("Agents", "AgentID", "AgentStatus <> 'Absent'", 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each lDrCollect In objData.Tables(0).Rows
                AssignedTo.Items.Add(lDrCollect("AgentID").ToString)
            Next
            objData.Dispose()
            bizObject = Nothing

        End If
ErrHandler:
    End Sub

    Private Sub ClearProjectItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearProjectItem.Click
        ClearItem()
    End Sub

    ''' <summary>
    ''' Resets the project item form and its session keys. Because it ends with a redirect, only the
    ''' session changes and ClearDirtyData's effects outlast this request.
    ''' </summary>
    Public Sub ClearItem()
        ' Removing the lock, highlight and page index keys means the reloaded page starts with no
        ' item held or selected.
        Session.Remove("RecordLockProjectItemID")
        Session.Remove("HighlightedProjectItemID")
        Session.Remove("ProjectItemsPageIndex")
        ErrorMessage.Text = ""
        DBID.Text = ""
        ' Setting SelectedItem.Text after index 0 blanks the caption of the first item itself, not
        ' only the selection; the same applies to Status, ItemType, Priority and Company.
        Phase.SelectedIndex = 0
        Phase.SelectedItem.Text = ""
        Name.Text = ""
        Sequence.Text = ""

        Description.Text = ""
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = ""
        ItemType.SelectedIndex = 0
        ItemType.SelectedItem.Text = ""
        Priority.SelectedIndex = 0
        Priority.SelectedItem.Text = ""
        ProjectedCost.Text = ""
        CurrentCost.Text = ""
        ActualCost.Text = ""
        PercentageCompleted.Text = ""


        Tier1.Text = ""
        Tier2.Text = ""
        Tier3.Text = ""
        Tier4.Text = ""
        ProposedStart.Text = ""
        ActualStart.Text = ""
        ProposedEnd.Text = ""
        ActualEnd.Text = ""
        Deadline.Text = ""
        AuditDate.Text = ""

        Company.SelectedIndex = 0
        Company.SelectedItem.Text = ""

        ' The cascading lists are emptied entirely, with no placeholder, unlike the handlers
        ' above.
        BusinessUnit.Items.Clear()
        SiteDropDown.Items.Clear()
        Organization.Items.Clear()
        Department.Items.Clear()

        ' The caption is read from Application under the language name plus " Save", so a Language
        ' of "English" reads the key "English Save".
        SaveProjectItem.Text = Application.Item(Session("Language") & " Save")
        Delete.Enabled = True
        AddResource.Enabled = True
        SelectResource.Enabled = True
        SelectResourceLabel.Enabled = True
        ItemResources.Enabled = True
        ItemResourceLabel.Enabled = True

        Session.Remove("ShowPhaseItems")
        ClearDirtyData()
        ' Response.Redirect ends the current request, so the page reloads as a fresh GET, not as a
        ' postback.
        Response.Redirect("ProjectItems.aspx")
    End Sub

End Class
