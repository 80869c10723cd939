' Saves the impacted-area form of an incident as an insert or an update when Save is clicked. The
' handler first checks the session and requires at least one identification choice. It then fills
' a fixed-slot array with "Column = 'value'" strings and passes it to EASave or EAUpdate on a
' late-bound BizClass.NET object. The branch depends on whether DBID already holds a key. After
' either call, the page relabels its buttons and redirects to itself.
Imports Microsoft.VisualBasic

Partial Public Class IncidentImpactedAreas
Inherits System.Web.UI.Page

    Private Sub SaveImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveImpactedArea.Click
        ' Errors jump silently to L0 only when the Tracing session value is "False"; otherwise
        ' runtime errors surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the response here, so nothing below runs without a login.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim j As String
        Dim k As Object
        Dim l(255) As Object
        Dim m, n, o, p As Object
        Dim q As String

        ' This requires at least one of the five identification lists to have non-blank text. The
        ' message text is looked up in Application state by the session language prefix plus the
        ' English phrase.
        If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ImpactedAreaSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" And Trim(Department.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select at least one item in the Identification.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each slot of l has a fixed meaning, and single quotes in values are doubled. A slot
        ' whose control has no selection is never assigned and stays Nothing.
        l(0) = "EAModule = 'Incident'"
        l(1) = "EAModuleID = '" & Replace(CStr(Session("RecordLockIncidentID")), "'", "''") & "'"

        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                l(2) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            Else
                l(2) = "Company = ''"
            End If
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                l(3) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                l(3) = "BusinessUnit = ''"
            End If
        End If

        If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
            If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                l(4) = "Site = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
            Else
                l(4) = "Site = ''"
            End If
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            If Trim(Organization.SelectedItem.Text) <> "" Then
                l(5) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                l(5) = "Organization = ''"
            End If
        End If

        If Not IsNothing(Department.SelectedItem) Then
            If Trim(Department.SelectedItem.Text) <> "" Then
                l(6) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                l(6) = "Department = ''"
            End If
        End If

        If Not IsNothing(Status.SelectedItem) Then
            If Trim(Status.SelectedItem.Text) <> "" Then
                l(7) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                l(7) = "Status = ''"
            End If
        End If

        If Not IsNothing(Description.Text) Then
            l(8) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            l(8) = "Description = ''"
        End If

        ' An empty DBID means a new record, so the submitter and creation date are set as well. On
        ' update, slots 9 and 12 stay Nothing.
        If DBID.Text = "" Then
            l(9) = "Submitter = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            l(10) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            If Not Trim(CStr(Now)).Length = 0 And IsDate(Now) Then
                q = ""
                Dim dtNow As Date = Now
                ' Parts are not zero-padded, so a time 9 minutes past the hour gives ":9:" rather
                ' than ":09:".
                q = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                l(11) = "LastModifiedDate = '" & Trim(q) & "'"
                l(12) = "CreateDate = '" & Trim(q) & "'"
            End If
        Else
            q = ""
            Dim dtNow As Date = Now
            q = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            l(10) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            l(11) = "LastModifiedDate = '" & Trim(q) & "'"
        End If

        If Trim(DBID.Text) = "" Then
            m = CreateObject("BizClass.NET")
            ' The returned key is written to DBID and the session, so a later save on this page
            ' takes the update branch.
            k = m.EASave("ImpactedArea", "ImpactedAreaID", l, Session("LoginType"), Session("LoginID"), Session.SessionID)
            m = Nothing
            DBID.Text = k
            ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Area")
            Session.Add("RecordLockIncidentImpactedAreaID", k)
        Else
            ' The key from the session is appended unquoted to build the update condition.
            p = "ImpactedAreaID = " & Session("RecordLockIncidentImpactedAreaID")
            j = Session("LoginID")
            o = Session("RecordLockIncidentImpactedAreaID")
            n = CreateObject("BizClass.NET")
            k = n.EAUpdate(o, "ImpactedArea", p, j, l, Session("LoginType"), Session("LoginID"), Session.SessionID)
            n = Nothing
            ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Area")
        End If

        SaveImpactedArea.Text = Application(Session("Language") & " Modify Impacted Area")
        DeleteImpactedArea.Enabled = True
        BindData()
        ' The redirect reloads the page after BindData, and the label changes above are set before
        ' it.
        Response.Redirect("IncidentImpactedAreas.aspx")
' Error target that simply ends the handler.
L0:
    End Sub

End Class
