' Keeps the problem impacted-area page's form state in session values so it can be put back after
' a trip to the problem search page. RestoreDirtyData reads the ProblemImpactedArea session keys
' back into the status list, the text fields and the five cascading lists. ClearDirtyData removes
' those keys along with the record-lock, highlight and page-index keys. The cascading lists run
' company, business unit, site, organization, department: each rebuilt list is reloaded through
' the EAGet call with a filter built from the choices in the lists above it, so they must be
' restored in that order. SearchButton_Click calls SaveDirtyData before redirecting, and every
' routine shares the same tracing-driven error handling.
Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

    Private Sub RestoreDirtyData()
        ' When the Tracing session value is anything but "False", a runtime error jumps to
        ' MyErrorHandler and the sub returns with the controls restored only up to that point;
        ' when it is "False", On Error GoTo 0 turns the handler off so the error reaches the
        ' caller.
        On Error GoTo MyErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0

        ' Restore any previous data
        Dim oRecordset As New ADODB.Recordset
        Dim oRecordset2 As New ADODB.Recordset

        ' Status is restored only if a status was saved; otherwise its items and selection are
        ' left alone.
        If Not IsNothing(Session("ProblemImpactedAreaStatus")) Then
            ' An empty list first gets a single-space item, so the list offers a blank choice
            ' besides the restored one.
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
            End If
            ' The saved status is matched against the existing items. It is added as a new item
            ' only when no item has that text.
            Dim oStatusItem As ListItem = Status.Items.FindByText(CStr(Session("ProblemImpactedAreaStatus")))
            If IsNothing(oStatusItem) Then
                oStatusItem = New ListItem(CStr(Session("ProblemImpactedAreaStatus")), CStr(Session("ProblemImpactedAreaStatus")))
                Status.Items.Add(oStatusItem)
            End If
            ' The selection is cleared before the restored item is marked, so that item ends up as
            ' the only selected one.
            Status.ClearSelection()
            oStatusItem.Selected = True
        End If

        ' Each text field is copied back on its own; a missing key leaves that field's current
        ' text unchanged.
        If Not IsNothing(Session("ProblemImpactedAreaSubmitter")) Then
            Submitter.Text = Session("ProblemImpactedAreaSubmitter")
        End If

        If Not IsNothing(Session("ProblemImpactedAreaCreateDate")) Then
            CreateDate.Text = Session("ProblemImpactedAreaCreateDate")
        End If

        If Not IsNothing(Session("ProblemImpactedAreaLastModifiedDate")) Then
            LastModifiedDate.Text = Session("ProblemImpactedAreaLastModifiedDate")
        End If

        If Not IsNothing(Session("ProblemImpactedAreaLastModifiedBy")) Then
            LastModifiedBy.Text = Session("ProblemImpactedAreaLastModifiedBy")
        End If

        If Not IsNothing(Session("ProblemImpactedAreaDescription")) Then
            Description.Text = Session("ProblemImpactedAreaDescription")
        End If

        If Not IsNothing(Session("ProblemImpactedAreaDBID")) Then
            DBID.Text = Session("ProblemImpactedAreaDBID")
        End If

        ' oImpactedAreas is a late-bound holder for the data object created for each list.
        ' strFilter is shared by the four dependent lists below and grows as each one adds the
        ' choice of the list above it.
        Dim oImpactedAreas
        Dim strFilter As String

        ' Set a value into the Impacted Area Company
        If Not IsNothing(Session("ProblemImpactedAreaCompany")) Then
            ' The company list is rebuilt only when the saved name differs from the text of the
            ' company currently shown as selected; a match keeps the list as it is.
            If Session("ProblemImpactedAreaCompany") <> Company.SelectedItem.Text Then
                Company.Items.Clear()
                If Not IsNothing(Session("ProblemImpactedAreaCompany")) Then
                    ' Add currently selected object to the list
                    Company.Items.Add(New ListItem(Session("ProblemImpactedAreaCompany"), Session("ProblemImpactedAreaCompany")))
                End If
                ' The resulting order is the saved company at index 0, then an empty entry, then
                ' every row from the query. The saved entry uses the name as both text and value,
                ' while query rows carry CompanyID as the value, and rows are added without
                ' checking for the saved name.
                Company.Items.Add(New ListItem("", ""))
                oImpactedAreas = CreateObject("EasyAccess.biz")
                ' "1=1" as the filter asks for all companies; rows come back sorted by CompanyName
                ' and are walked as an ADODB recordset until EOF.
                oRecordset2 = oImpactedAreas.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRecordset2.EOF Then
                    Do While Not oRecordset2.EOF
                        Company.Items.Add(New ListItem(oRecordset2.Fields("CompanyName").Value, oRecordset2.Fields("CompanyID").Value))
                        oRecordset2.MoveNext()
                    Loop
                End If
                oRecordset2.Close()
                oImpactedAreas = Nothing
            End If
        End If

        ' Set a value into the Impacted Area BusinessUnit
        If Not IsNothing(Session("ProblemImpactedAreaBusinessUnit")) Then
            ' Unlike company, a blank saved value also forces a rebuild, so a blank saved business
            ' unit still reloads the full list for the current company.
            If Trim(Session("ProblemImpactedAreaBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("ProblemImpactedAreaBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("ProblemImpactedAreaBusinessUnit")) Then
                    BusinessUnit.Items.Add(New ListItem(Session("ProblemImpactedAreaBusinessUnit"), Session("ProblemImpactedAreaBusinessUnit")))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                ' Get configurable data with filter for BusinessUnit
                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        strFilter = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strFilter = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If

                oImpactedAreas = CreateObject("EasyAccess.biz")
                oRecordset2 = oImpactedAreas.EAGet("BusinessUnit", "BusinessUnitName", strFilter, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' Load each BusinessUnit
                If Not oRecordset2.EOF Then
                    Do While Not oRecordset2.EOF
                        ' Rows whose name is null are skipped, and each kept name serves as both
                        ' text and value.
                        If Not IsDBNull(oRecordset2.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(oRecordset2.Fields("BusinessUnitName").Value, oRecordset2.Fields("BusinessUnitName").Value))
                        End If
                        oRecordset2.MoveNext()
                    Loop
                End If
                oRecordset2.Close()
                oImpactedAreas = Nothing
            End If
        End If

        ' Set a value into the Impacted Area Site
        If Not IsNothing(Session("ProblemImpactedAreaSite")) Then
            If Trim(Session("ProblemImpactedAreaSite")) <> Trim(ImpactedAreaSite.SelectedItem.Text) Or Trim(Session("ProblemImpactedAreaSite")) = "" Then
                ImpactedAreaSite.Items.Clear()
                If Not IsNothing(Session("ProblemImpactedAreaSite")) Then
                    ImpactedAreaSite.Items.Add(New ListItem(Session("ProblemImpactedAreaSite"), Session("ProblemImpactedAreaSite")))
                End If
                ImpactedAreaSite.Items.Add(New ListItem("", ""))
                ' Get configurable data with filter for ImpactedAreaSite
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        ' Len of an unset string is 0, so this branch starts a fresh filter when
                        ' no company filter was built and otherwise appends to it. Example: with
                        ' the company filter above and business unit East, the site query gets
                        ' CompanyName = 'O''Neil' And BusinessUnitName = 'East'.
                        If (Len(strFilter) = 0) Then
                            strFilter = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strFilter = strFilter & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                oImpactedAreas = CreateObject("EasyAccess.biz")
                oRecordset2 = oImpactedAreas.EAGet("Site", "SiteName", strFilter, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' Load each ImpactedAreaSite
                If Not oRecordset2.EOF Then
                    Do While Not oRecordset2.EOF
                        If Not IsDBNull(oRecordset2.Fields("SiteName").Value) And Not IsDBNull(oRecordset2.Fields("SiteName").Value) Then
                            ImpactedAreaSite.Items.Add(New ListItem(oRecordset2.Fields("SiteName").Value, oRecordset2.Fields("SiteName").Value))
                        End If
                        oRecordset2.MoveNext()
                    Loop
                End If
                oRecordset2.Close()
                oImpactedAreas = Nothing
            End If
        End If

        ' Set a value into the Impacted Area Organization
        If Not IsNothing(Session("ProblemImpactedAreaOrganization")) Then
            If Trim(Session("ProblemImpactedAreaOrganization")) <> Trim(Organization.SelectedItem.Text) Or Trim(Session("ProblemImpactedAreaOrganization")) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("ProblemImpactedAreaOrganization")) Then
                    Organization.Items.Add(New ListItem(Session("ProblemImpactedAreaOrganization"), Session("ProblemImpactedAreaOrganization")))
                End If
                Organization.Items.Add(New ListItem("", ""))
                ' Same pattern one level down: the chosen site is appended, so the organization
                ' query is narrowed by company, business unit and site together, as far as each
                ' was set.
                If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
                    If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                        If (Len(strFilter) = 0) Then
                            strFilter = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strFilter = strFilter & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                oImpactedAreas = CreateObject("EasyAccess.biz")
                oRecordset2 = oImpactedAreas.EAGet("Organization", "OrganizationName", strFilter, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not oRecordset2.EOF Then
                    Do While Not oRecordset2.EOF
                        If Not IsDBNull(oRecordset2.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(oRecordset2.Fields("OrganizationName").Value, oRecordset2.Fields("OrganizationName").Value))
                        End If
                        oRecordset2.MoveNext()
                    Loop
                End If
                oRecordset2.Close()
                oImpactedAreas = Nothing
            End If
        End If

        ' Set a value into the Impacted Area Department
        If Not IsNothing(Session("ProblemImpactedAreaDepartment")) Then
            If Trim(Session("ProblemImpactedAreaDepartment")) <> Trim(Department.SelectedItem.Text) Or Trim(Session("ProblemImpactedAreaDepartment")) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session("ProblemImpactedAreaDepartment")) Then
                    Department.Items.Add(New ListItem(Session("ProblemImpactedAreaDepartment"), Session("ProblemImpactedAreaDepartment")))
                End If
                Department.Items.Add(New ListItem("", ""))
                ' The department query adds the chosen organization last; with every list set, its
                ' filter holds all four conditions joined by And.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If (Len(strFilter) = 0) Then
                            strFilter = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strFilter = strFilter & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                oImpactedAreas = CreateObject("EasyAccess.biz")
                oRecordset2 = oImpactedAreas.EAGet("Department", "DepartmentName", strFilter, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRecordset2.EOF Then
                    Do While Not oRecordset2.EOF
                        If Not IsDBNull(oRecordset2.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(oRecordset2.Fields("DepartmentName").Value, oRecordset2.Fields("DepartmentName").Value))
                        End If
                        oRecordset2.MoveNext()
                    Loop
                End If
                oRecordset2.Close()
                oImpactedAreas = Nothing
            End If
        End If

' Target of every On Error jump in this sub; reaching it ends the sub without further work.
MyErrorHandler: ' RestoreDirtyData
    End Sub

    ''' <summary>
    ''' Removing a key that is not in the session does nothing, so this can run whether or not state
    ''' was saved. It also removes keys that RestoreDirtyData does not read: the record lock, the
    ''' highlighted row and the page index.
    ''' </summary>
    Private Sub ClearDirtyData()
        On Error GoTo MyErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0

        ' Clear any previously saved data
        Session.Remove("ProblemImpactedAreaStatus")
        Session.Remove("ProblemImpactedAreaDescription")
        Session.Remove("ProblemImpactedAreaCompany")
        Session.Remove("ProblemImpactedAreaBusinessUnit")
        Session.Remove("ProblemImpactedAreaSite")
        Session.Remove("ProblemImpactedAreaOrganization")
        Session.Remove("ProblemImpactedAreaDepartment")
        Session.Remove("ProblemImpactedAreaDBID")
        Session.Remove("ProblemImpactedAreaSubmitter")
        Session.Remove("ProblemImpactedAreaCreateDate")
        Session.Remove("ProblemImpactedAreaLastModifiedBy")
        Session.Remove("ProblemImpactedAreaLastModifiedDate")
        Session.Remove("RecordLockProblemImpactedAreaID")
        Session.Remove("HighlightedProblemImpactedArea")
        Session.Remove("ProblemImpactedAreaPageIndex")
MyErrorHandler: '  ClearDirtyData
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        On Error GoTo MyErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0

        ' Form state goes to the session before leaving, because Response.Redirect ends the
        ' current request and nothing after it on this page runs.
        SaveDirtyData()
        ' Remove followed by Add leaves a single JustLoggedIn entry set to "True" for when the
        ' search page loads.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("ProblemSearch.aspx")

MyErrorHandler: ' SearchButton_Click
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object, and since nothing is assigned to it,
    ''' callers get Nothing.
    ''' </summary>
    Function SetLoginView()
        On Error GoTo MyErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        '	Check login view

        If Session("LoginType") = "Contact" Then
        End If

MyErrorHandler: ' SetLoginView
    End Function

End Class
