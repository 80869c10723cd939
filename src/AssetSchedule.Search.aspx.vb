Option Explicit On 

Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a filter string from the filled-in search fields and stores it in the session.
    ''' BindData then reads it back to query and fill the grid. Fields are only combined, never
    ''' sorted or ranked, so the filter's text follows the order of the checks below.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' Errors are trapped only when Tracing is exactly "False", the same rule the grid handlers
        ' use. In any other case an error is raised to the caller.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        ' The highlighted value is a row index within a page, so it would point at an unrelated
        ' row once the result set changes.
        Session.Remove("HighlightedAssetScheduleID")
        Dim strSearchCriteria As String = ""
        ' Every clause is joined with AND, so each field the user fills narrows the result
        ' further.
        Dim strPrefix As String = " And "
        ' Free-text fields are trimmed and matched anywhere in the column with LIKE. Single quotes
        ' are doubled so the value stays inside its literal. For example, " O'Brien " becomes Name
        ' LIKE '%O''Brien%'.
        If (Trim(Name.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Name LIKE '%" & Replace(Trim(Name.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Name LIKE '%" & Replace(Trim(Name.Text), "'", "''") & "%'"
            End If
        End If
        ' Drop-down fields use the selected item's Value and an exact match, while SaveDirtyData
        ' keeps their Text. An item whose Value is blank after trimming adds no clause. For
        ' example, Name "Pump" with Status value "Open" yields Name LIKE '%Pump%' And Status
        ' ='Open'.
        If (Trim(ScheduleType.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ScheduleType = '" & Replace(Trim(ScheduleType.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ScheduleType ='" & Replace(Trim(ScheduleType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If (Trim(Description.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ScheduleClass.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                ' The ScheduleClass control filters the column named Class.
                strSearchCriteria = "Class = '" & Replace(Trim(ScheduleClass.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Class ='" & Replace(Trim(ScheduleClass.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Type.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Type = '" & Replace(Trim(Type.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Type ='" & Replace(Trim(Type.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Frequency.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Frequency = '" & Replace(Trim(Frequency.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Frequency ='" & Replace(Trim(Frequency.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Period is a text box, so it gets a partial LIKE match rather than the exact match used
        ' for the drop-downs.
        If (Trim(Period.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Period LIKE '%" & Replace(Trim(Period.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Period LIKE '%" & Replace(Trim(Period.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(Tier1.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Tier1 ='" & Replace(Trim(Tier1.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Tier2.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Tier2 ='" & Replace(Trim(Tier2.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Tier3.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Tier3 ='" & Replace(Trim(Tier3.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Tier4.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Tier4 ='" & Replace(Trim(Tier4.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Status.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Status ='" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Company.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Company = '" & Replace(Trim(Company.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Company ='" & Replace(Trim(Company.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(BusinessUnit.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "BusinessUnit ='" & Replace(Trim(BusinessUnit.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(ScheduleSite.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                ' The ScheduleSite control filters the column named Site.
                strSearchCriteria = "Site = '" & Replace(Trim(ScheduleSite.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Site ='" & Replace(Trim(ScheduleSite.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Department is checked before Organization here. Because all clauses are ANDed, the order
        ' changes only the text of the filter, not which rows match.
        If (Trim(Department.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Department = '" & Replace(Trim(Department.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Department ='" & Replace(Trim(Department.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(Organization.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Organization = '" & Replace(Trim(Organization.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "Organization ='" & Replace(Trim(Organization.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If (Trim(AssignedTo.SelectedItem.Value).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "AssignedTo ='" & Replace(Trim(AssignedTo.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' The date and duration fields are compared with LIKE on the typed text, so a fragment
        ' rather than a complete value is enough to narrow the result.
        If (Trim(ScheduledStartDate.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ScheduledStartDate LIKE '%" & Replace(Trim(ScheduledStartDate.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ScheduledStartDate LIKE '%" & Replace(Trim(ScheduledStartDate.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ScheduledEndDate.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ScheduledEndDate LIKE '%" & Replace(Trim(ScheduledEndDate.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ScheduledEndDate LIKE '%" & Replace(Trim(ScheduledEndDate.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ScheduledDuration.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ScheduledDuration LIKE '%" & Replace(Trim(ScheduledDuration.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ScheduledDuration LIKE '%" & Replace(Trim(ScheduledDuration.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ActualStartDate.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ActualStartDate LIKE '%" & Replace(Trim(ActualStartDate.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ActualStartDate LIKE '%" & Replace(Trim(ActualStartDate.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ActualEndDate.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ActualEndDate LIKE '%" & Replace(Trim(ActualEndDate.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ActualEndDate LIKE '%" & Replace(Trim(ActualEndDate.Text), "'", "''") & "%'"
            End If
        End If
        If (Trim(ActualDuration.Text).Length <> 0) Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "ActualDuration LIKE '%" & Replace(Trim(ActualDuration.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strPrefix & "ActualDuration LIKE '%" & Replace(Trim(ActualDuration.Text), "'", "''") & "%'"
            End If
        End If
        ' Every search is confined to schedules of the current asset, taken from RecordLockAssetID
        ' in the session and inserted without quotes. User clauses are wrapped in parentheses
        ' after it, for example: EAModule = 'Asset' and EAModuleID = 42 And (Name LIKE '%Pump%').
        ' With no fields filled, all schedules of that asset are returned.
        If strSearchCriteria = "" Then
            strSearchCriteria = "EAModule = 'Asset' and EAModuleID = " & Session.Item("RecordLockAssetID")
        Else
            strSearchCriteria = "EAModule = 'Asset' and EAModuleID = " & Session.Item("RecordLockAssetID") & strPrefix & "(" & strSearchCriteria & ")"
        End If
        ' BindData and each later paging postback read this key, so the filter stays in force
        ' across pages until the next search replaces it.
        Session.Remove("AssetScheduleSearchCriteria")
        Session.Add("AssetScheduleSearchCriteria", strSearchCriteria)
        ' The grid's page index is not reset here. BindData returns to the first page only when
        ' fewer than ten rows come back.
        BindData()

        Exit_Renamed:
        Exit Sub

        ' Unlike the grid handlers, a failure writes a fixed text straight into the response
        ' instead of calling ShowMessage. If the failure comes while the filter is being built,
        ' the previous criteria stay in the session.
        Err_Renamed:
        Response.Write("The search could not be completed.")
        Resume Exit_Renamed

    End Sub

    ''' <summary>
    ''' These navigation handlers redirect at once, without calling SaveDirtyData and without error
    ''' trapping. Entries on the form are therefore not carried to the next page through the
    ''' session.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    Protected Sub Licenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
