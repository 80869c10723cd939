Option Strict Off

Partial Public Class SoftwareSchedule
Inherits System.Web.UI.Page

    'Categorization

    'Company

    Private Sub CreateNewSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewSchedule.Click
        'Setup session variables
        Session.Remove("StartNewSchedule") : Session.Add("StartNewSchedule", "True")
        'Clear info
        Clear_Info()
    End Sub

    Private Sub Tier1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier1.SelectedIndexChanged
        ' Errors jump to PROC_ERR only when Tracing is the string "False". With any other value,
        ' including a missing Tracing entry, errors are raised to the page instead.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        'Make sure that the user is logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'Declare all variables
        Dim bizObject As Object
        Dim rsData As ADODB.Recordset = New ADODB.Recordset
        Dim strProduct As Object

        bizObject = CreateObject("BeldaLia.biz")

        If Not IsNothing(Tier1.SelectedItem.Text) And Not Trim(Tier1.SelectedItem.Value).Length = 0 Then
            ' AND binds before OR, so the group-membership branch repeats the EAModule filter.
            ' Quotes are doubled so each value stays inside its SQL string literal.
            rsData = bizObject.EASelect("Select Distinct Version FROM Categorizations WHERE EAModule = 'Asset' AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' And (Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( EAModule = 'Asset' AND Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' With no usable product value, only entries with no company, or whose company is one
            ' of the user's groups, are listed.
            rsData = bizObject.EASelect("Select Distinct Version FROM Categorizations WHERE EAModule = 'Asset' AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        strProduct = Tier1.SelectedItem.Text

        'Clear out any Tier2, Tier3 and Tier4 values.
        Tier2.Items.Clear() : Tier3.Items.Clear() : Tier4.Items.Clear()
        'Add a blank item to Tier2, Tier3 and Tier4
        Tier2.Items.Add("") : Tier3.Items.Add("") : Tier4.Items.Add("")
        'If any rows are returned, add the versions to Tier2
        If Not rsData.EOF Then
            Do Until rsData.EOF
                ' The version serves as both text and value. Later handlers test the trimmed
                ' value, so a blank version acts as no selection.
                Tier2.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("Version").Value, rsData.Fields("Version").Value))
                rsData.MoveNext()
            Loop
        End If
        ' Object and Reference Cleanup
        rsData.Close() : bizObject = Nothing
        Exit Sub
' This label is reached only through On Error. The handler then ends silently, and the dropdown
' lists keep whatever had been filled before the error.
PROC_ERR:
    End Sub

    Private Sub Tier2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        'Make sure that the user is logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'Declare all variables
        Dim bizObject As Object
        Dim rsData As ADODB.Recordset = New ADODB.Recordset
        Dim strProduct As Object
        Dim strVersion As Object

        'If Tier2 has a version selected, add the platforms for it
        If Not IsNothing(Tier2.SelectedItem.Text) And Not Trim(Tier2.SelectedItem.Value).Length = 0 Then
            strVersion = Tier2.SelectedItem.Text
            strProduct = Tier1.SelectedItem.Text
            'Clear the platform list and add a default line to it.
            Tier3.Items.Clear() : Tier4.Items.Clear()
            ' The placeholder here is a single space. The next handler trims it to length 0, so it
            ' counts as no selection, the same as "".
            Tier3.Items.Add(" ") : Tier4.Items.Add(" ")

            bizObject = CreateObject("BeldaLia.biz")
            If Not IsNothing(Company.SelectedItem) Then
                ' Both branches send the same filter, so company and group limits do not apply to
                ' this platform list.
                rsData = bizObject.EASelect("Select Distinct Platform FROM Categorizations WHERE EAModule = 'Asset' AND Product = '" & Replace(Trim(strProduct), "'", "''") & "' AND Version = '" & Replace(Trim(strVersion), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rsData = bizObject.EASelect("Select Distinct Platform FROM Categorizations WHERE EAModule = 'Asset' AND Product = '" & Replace(Trim(strProduct), "'", "''") & "'AND  Version = '" & Replace(Trim(strVersion), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            'If any rows are returned, add the platforms to Tier3
            If Not rsData.EOF Then
                Do Until rsData.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("Platform").Value, rsData.Fields("Platform").Value))
                    rsData.MoveNext()
                Loop
            End If
            ' Object and Reference Cleanup
            rsData.Close() : bizObject = Nothing
        Else
            'Clear out any Tier3 values.
            Tier3.Items.Clear()
            'Add a blank item to Tier3
            Tier3.Items.Add("")

            'Add the platforms to the dropdown list
            bizObject = CreateObject("BeldaLia.biz")
            If Not IsNothing(Company.SelectedItem) Then
                ' In this query, only the group-membership branch also matches on the version.
                rsData = bizObject.EAGet("Categorizations", "Platform", "EAModule = 'Asset' and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') " & _
                            "or (Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rsData = bizObject.EAGet("Categorizations", "Platform", "EAModule = 'Asset' and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') " & _
                            "or (Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            'If any rows are returned, add the platforms to Tier3
            If Not rsData.EOF Then
                Do Until rsData.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("Platform").Value, rsData.Fields("Platform").Value))
                    rsData.MoveNext()
                Loop
            End If

            ' Object and Reference Cleanup
            rsData.Close() : bizObject = Nothing
            ' Tier4 is cleared without a blank item being added back, so it is left empty.
            Tier4.Items.Clear()
        End If
        Exit Sub
        'Reaching this point means that an error has occurred.
PROC_ERR:
    End Sub

    Private Sub Tier3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'Make sure that the user is logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'Declare all variables
        Dim bizObject As Object
        Dim rsData As ADODB.Recordset = New ADODB.Recordset
        Dim strPlatform As Object

        'If Tier3 has a platform selected, add the databases for the platform
        If Not IsNothing(Tier3.SelectedItem.Text) And Not Trim(Tier3.SelectedItem.Value).Length = 0 Then
            strPlatform = Tier3.SelectedItem.Text
            'Clear the database list and add a default line to it.
            Tier4.Items.Clear()
            ' The single-space placeholder trims to empty, just like "".
            Tier4.Items.Add(" ")

            'Add the databases to the Tier4 dropdown list
            bizObject = CreateObject("BeldaLia.biz")
            ' Databases come from 'Schedule' rows and are matched by platform alone, not by
            ' product or version. The earlier tiers read 'Asset' rows.
            rsData = bizObject.EASelect("Select Distinct DB FROM Categorizations WHERE EAModule = 'Schedule' AND Platform = '" & Replace(Trim(strPlatform), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'If any rows are returned
            If Not rsData.EOF Then
                Do Until rsData.EOF
                    Tier4.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("DB").Value, rsData.Fields("DB").Value))
                    rsData.MoveNext()
                Loop
            End If
            ' Object and Reference Cleanup
            rsData.Close() : bizObject = Nothing
        Else
            'Clear out any Tier3 values.
            Tier3.Items.Clear()
            'Add a blank item to Tier3
            Tier3.Items.Add("")

            'Add the platforms for the selected version
            bizObject = CreateObject("BeldaLia.biz")
            ' Platforms here are matched by version only, from 'Schedule' rows. This can differ
            ' from the 'Asset' list that Tier2 builds.
            rsData = bizObject.EASelect("Select Distinct Platform FROM Categorizations WHERE EAModule = 'Schedule' AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'If any rows are returned
            If Not rsData.EOF Then
                Do Until rsData.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rsData.Fields("Platform").Value, rsData.Fields("Platform").Value))
                    rsData.MoveNext()
                Loop
            End If
            ' Object and Reference Cleanup
            rsData.Close() : bizObject = Nothing
            ' As in the Tier2 handler, Tier4 is left with no items, not even a blank one.
            Tier4.Items.Clear()
        End If
        Exit Sub
PROC_ERR:
    End Sub

End Class
