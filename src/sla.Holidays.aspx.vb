Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class sla
    Inherits System.Web.UI.Page

    Private Sub AddHoliday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddHoliday.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim obj(255) As Object
        Dim returnobj, objBiz As Object
        Dim rst As New ADODB.Recordset
        Dim Desc As String

        If dbid.Text = "" Or Not IsNumeric(dbid.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating a SLA to add a Holiday.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(Holiday.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Holiday. Use the Calendar to select a date.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(Holiday)
            Exit Sub
        End If
        'Check if holiday is a date format
        If Not IsDate(Holiday.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Holiday is not a correct Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(Holiday)
            Exit Sub
        End If

        'Need to check that holiday isn't already in holidays table for sla (validation)
        'Instantiate Biz COM object
        objBiz = CreateObject("EasyAccess.biz")
        'Get Description and Holidays
        rst = objBiz.EAGet("SLAHolidays", "SLAHolidayDescription", "SLAID = " & Val(dbid.Text) & " And SLAHolidayDate = '" & Replace(Holiday.Text, "'", "''") & "'", 2, "SLAHolidayDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rst.EOF Then
            If Not IsDBNull(rst.Fields("SLAHolidayDescription").Value) Then
                Desc = rst.Fields("SLAHolidayDescription").Value
            Else
                Desc = "No Description"
            End If
            rst.Close()
            objBiz = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " This holiday is already associated with this SLA.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"

            Exit Sub
        End If
        rst.Close()
        objBiz = Nothing

        obj(0) = "SLAID = " & dbid.Text
        obj(1) = "SLAHolidayDate = '" & Replace(Holiday.Text, "'", "''") & "'"
        If Not IsNothing(Description) And Description.Text <> "" Then
            obj(2) = "SLAHolidayDescription = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            obj(2) = "SLAHolidayDescription = ''"
        End If
        'Instantiate Biz COM object to save details
        objBiz = CreateObject("EasyAccess.biz")
        returnobj = objBiz.EASave("SLAHolidays", "SLAHolidayID", obj, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing

        'Repopulate the list  
        Holidays.Items.Clear()

        objBiz = CreateObject("EasyAccess.biz")
        rst = objBiz.EAGet("SLAHolidays", "*", "SLAID = " & dbid.Text, 200, "SLAHolidayDate", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Do While Not rst.EOF
            If Not IsDBNull(rst.Fields("SLAHolidayDate").Value) Then
                Holidays.Items.Add(rst.Fields("SLAHolidayDate").Value)
            End If
            rst.MoveNext()
        Loop
        rst.Close()
        objBiz = Nothing

        Holiday.Text = ""
        Description.Text = ""

ErrorHandler:

    End Sub

    Private Sub DeleteHoliday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteHoliday.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim returnobj, objBiz As Object
        Dim rst As New ADODB.Recordset

        If dbid.Text = "" Or Not IsNumeric(dbid.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating a SLA to delete a Holiday.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Holidays.SelectedItem Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a Holiday to delete from the Holidays drop down list.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(Holidays)
            Exit Sub
        End If

        If Trim(Holidays.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a Holiday to delete from the Holidays drop down list.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(Holidays)
            Exit Sub
        End If

        'Instantiate Biz COM object
        objBiz = CreateObject("EasyAccess.biz")
        returnobj = objBiz.EADelete("SLAHolidays", "SLAID = " & dbid.Text & " And SLAHolidayDate = '" & Replace(Holidays.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing

        'Repopulate the list  
        Holidays.Items.Clear()

        objBiz = CreateObject("EasyAccess.biz")
        rst = objBiz.EAGet("SLAHolidays", "*", "SLAID = " & dbid.Text, 200, "SLAHolidayDate", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Do While Not rst.EOF
            If Not IsDBNull(rst.Fields("SLAHolidayDate").Value) Then
                Holidays.Items.Add(rst.Fields("SLAHolidayDate").Value)
            End If
            rst.MoveNext()
        Loop
        rst.Close()
        objBiz = Nothing

        Holiday.Text = ""
        Description.Text = ""

ErrorHandler:

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        'Clear the Log in ID, password and status
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:

    End Sub

    Public Function StillLoggedIn() As Boolean
        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim LID As String

        'Replace all ' with '' so to avoid SQL injection
        LID = Replace(Session.Item("LoginID"), "'", "''")

        'Check status of this log in id first if support then get logged in from support, if Normal then get from Ldap tab to check that user is logged in, else 
        'try again
        Dim rst As ADODB.Recordset

        Dim objBiz = CreateObject("EasyAccess.biz")

        rst = objBiz.EAGet("Agents", "Status", "AgentID ='" & LID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rst.EOF Then
            StillLoggedIn = False
            rst.Close()
            objBiz = Nothing
            objBiz = CreateObject("EasyAccess.biz")
            rst = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rst.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(rst.Fields("Status").Value) AndAlso rst.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else
            rst.MoveFirst()
            If IsDBNull(rst.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rst.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rst.Close()
        objBiz = Nothing

ErrorHandler:

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")

ErrorHandler:

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        ''----If you are tracing errors continue with this next line otherwise do not (use for debugging online):
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")

ErrorHandler:

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Response.Redirect("SLAAssociations.aspx")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Response.Redirect("SLAAttachments.aspx")
    End Sub

End Class
