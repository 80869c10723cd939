' Builds a text filter for software schedule records from the search form and starts the rebinding
' of results. Search_Click checks every text box and drop-down in a fixed order, appends one
' condition per non-blank value, and joins them with " And ". When no field is filled it falls
' back to a filter on the Software module and the session's RecordLockSoftwareID. The finished
' string goes into session under SoftwareScheduleSearchCriteria before BindData is called. The
' other two handlers only redirect to other pages.
Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each condition is written to match a column of the same name, except that ScheduleClass maps
    ''' to Class and ScheduleSite maps to Site. Text boxes produce substring LIKE tests and
    ''' drop-downs produce exact equality tests. For example, Name "O'Brien" with Status "Open"
    ''' gives "Name LIKE '%O''Brien%' And Status ='Open'".
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' Errors are trapped only when the session's Tracing value is the string "False". Any
        ' other value, including a missing one, lets errors rise out of the handler so they can be
        ' seen.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The highlighted schedule ID is dropped from session before a new result set is built. It
        ' is removed even when a later step fails.
        Session.Remove("HighlightedSoftwareScheduleID")

        '*** Clear out the search. ***
        Dim strsearchcriteria As String = ""

        '*** Set up AND crit. ***
        Dim strand As String = " And "

        '*** Check each control for a value. ***
        If Len(Trim(Name.Text)) Then
            ' Every block uses the same test. The first non-blank field starts the string without
            ' a joiner, and each later field is prefixed with strand, so the result never begins
            ' or ends with " And ".
            If strsearchcriteria = "" Then
                ' Doubling each single quote keeps a quote typed by the user from ending the
                ' literal early. Trim strips spaces at both ends, and Len of a blank value is 0,
                ' which the If above treats as False.
                strsearchcriteria = "Name LIKE '%" & Replace(Trim(Name.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Name LIKE '%" & Replace(Trim(Name.Text), "'", "''") & "%'"
            End If
        End If

        ' A drop-down is skipped when the value of its selected item is blank or all spaces. A
        ' list whose default item has an empty value therefore adds no condition.
        If Len(Trim(ScheduleType.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ScheduleType = '" & Replace(Trim(ScheduleType.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ScheduleType ='" & Replace(Trim(ScheduleType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Description.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If


        ' The ScheduleClass control filters the Class column rather than a column named after the
        ' control.
        If Len(Trim(ScheduleClass.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Class = '" & Replace(Trim(ScheduleClass.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Class ='" & Replace(Trim(ScheduleClass.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If Len(Trim(Type.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Type = '" & Replace(Trim(Type.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Type ='" & Replace(Trim(Type.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Frequency.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Frequency = '" & Replace(Trim(Frequency.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Frequency ='" & Replace(Trim(Frequency.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' Period is a text box, so it is matched as a substring with LIKE rather than by equality.
        If Len(Trim(Period.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Period LIKE '%" & Replace(Trim(Period.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Period LIKE '%" & Replace(Trim(Period.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Tier1.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Tier1 ='" & Replace(Trim(Tier1.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Tier2.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Tier2 ='" & Replace(Trim(Tier2.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Tier3.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Tier3 ='" & Replace(Trim(Tier3.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Tier4.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Tier4 ='" & Replace(Trim(Tier4.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Status.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Status ='" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Company.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Company = '" & Replace(Trim(Company.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Company ='" & Replace(Trim(Company.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(BusinessUnit.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "BusinessUnit ='" & Replace(Trim(BusinessUnit.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' The ScheduleSite control filters the Site column.
        If Len(Trim(ScheduleSite.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Site = '" & Replace(Trim(ScheduleSite.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Site ='" & Replace(Trim(ScheduleSite.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Department.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Department = '" & Replace(Trim(Department.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Department ='" & Replace(Trim(Department.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Len(Trim(Organization.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "Organization = '" & Replace(Trim(Organization.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "Organization ='" & Replace(Trim(Organization.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If Len(Trim(AssignedTo.SelectedItem.Value)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Value), "'", "''") & "'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "AssignedTo ='" & Replace(Trim(AssignedTo.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' Date and duration fields are compared as text with LIKE. For example, "2" matches any
        ' stored value whose text contains a 2 anywhere, not a date range.
        If Len(Trim(ScheduledStartDate.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ScheduledStartDate LIKE '%" & Replace(Trim(ScheduledStartDate.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ScheduledStartDate LIKE '%" & Replace(Trim(ScheduledStartDate.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(ScheduledEndDate.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ScheduledEndDate LIKE '%" & Replace(Trim(ScheduledEndDate.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ScheduledEndDate LIKE '%" & Replace(Trim(ScheduledEndDate.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(ScheduledDuration.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ScheduledDuration LIKE '%" & Replace(Trim(ScheduledDuration.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ScheduledDuration LIKE '%" & Replace(Trim(ScheduledDuration.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(ActualStartDate.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ActualStartDate LIKE '%" & Replace(Trim(ActualStartDate.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ActualStartDate LIKE '%" & Replace(Trim(ActualStartDate.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(ActualEndDate.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ActualEndDate LIKE '%" & Replace(Trim(ActualEndDate.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ActualEndDate LIKE '%" & Replace(Trim(ActualEndDate.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(ActualDuration.Text)) Then
            If strsearchcriteria = "" Then
                strsearchcriteria = "ActualDuration LIKE '%" & Replace(Trim(ActualDuration.Text), "'", "''") & "%'"
            Else
                strsearchcriteria = strsearchcriteria & strand & "ActualDuration LIKE '%" & Replace(Trim(ActualDuration.Text), "'", "''") & "%'"
            End If
        End If

        ' This default applies only when every field is blank. Because of it, an empty search
        ' still narrows results to schedules tied to the software record in RecordLockSoftwareID
        ' instead of returning everything.
        If strsearchcriteria = "" Then
            strsearchcriteria = "EAModule = 'Software' and EAModuleID = " & Session("RecordLockSoftwareID")
        End If

        ' The old criteria are removed and the new string is added under the same key. The string
        ' is stored before BindData runs.
        Session.Remove("SoftwareScheduleSearchCriteria")
        Session.Add("SoftwareScheduleSearchCriteria", strsearchcriteria)

        ' If an earlier step raised a trapped error, control jumps past this call, so the grid is
        ' not rebound and the session criteria may be left unchanged.
        BindData()
' This label is also reached normally after BindData, where it does nothing further. A trapped
' error lands here and simply ends the handler without reporting anything.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Leaves the schedule page for the asset console. No search state is touched here, so the
    ''' session keys set by Search_Click remain.
    ''' </summary>
    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Sends the user to the help console page without changing session values.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
