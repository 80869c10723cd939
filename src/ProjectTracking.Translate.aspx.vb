' Localizes the project-tracking page's captions and handles its header links and logout. Every
' caption is read from application state under a key made of the session's language, a space and
' the English text, so those entries must be loaded before Translate runs. Logout and
' GetServerTime each create a late-bound business object, make their calls on it and release it.
' Logout deletes the user's RecordLock rows and saves a "Logged Out" agent status before
' abandoning the session. The remaining handlers only redirect to other pages.
Imports Microsoft.VisualBasic
Imports System.Exception
Imports System.Web.UI
Imports System.Data.SqlClient

Partial Public Class ProjectTracking
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills each control's Text by key lookup; for example, a language of "French" makes the
    ''' search button read the entry "French Search". The English text in the key must match the
    ''' application entry exactly, including case and trailing colons.
    ''' </summary>
    Private Sub Translate()

        ProjectTrackingLabel.Text = Application.Item(Session("Language") & " Project Tracking")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Project.Text = Application.Item(Session("Language") & " Project")
        Resources.Text = Application.Item(Session("Language") & " Resources")
        Phases.Text = Application.Item(Session("Language") & " Phases")
        Items.Text = Application.Item(Session("Language") & " Items")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Dependencies.Text = Application.Item(Session("Language") & " Dependencies")
        ' The key uses the plural "Worklogs" even though the control is named Worklog.
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session("Language") & " Tracking")

        Label5.Text = Application.Item(Session("Language") & " Project Costs")
        ' These keys end with a colon, so the stored entries must include it too.
        TotalProjectedItemCostLabel.Text = Application.Item(Session("Language") & " Total Projected Costs:")
        TotalCurrentItemCosts.Text = Application.Item(Session("Language") & " Total Current Costs:")

        Label21.Text = Application.Item(Session("Language") & " Total Project Item Hours:")
        Label22.Text = Application.Item(Session("Language") & " Total Project Change Request Hours:")
        Label23.Text = Application.Item(Session("Language") & " Total Project Task Hours:")


        Label15.Text = Application.Item(Session("Language") & " Project Items")
        Label16.Text = Application.Item(Session("Language") & " Project Change Requests")
        Label17.Text = Application.Item(Session("Language") & " Project Tasks")

        NumberOfProjectItemsLabel.Text = Application.Item(Session("Language") & " Number of Project Items")
        ItemsCompletedLabel.Text = Application.Item(Session("Language") & " Project Items Completed")
        Label9.Text = Application.Item(Session("Language") & " Number of Late Items")
        TotalNumberOfRejectedItemsLable.Text = Application.Item(Session("Language") & " Number of Rejected Items")
        Label1.Text = Application.Item(Session("Language") & " Number of Project Change Requests")
        Label2.Text = Application.Item(Session("Language") & " Change Requests Completed")
        Label4.Text = Application.Item(Session("Language") & " Number of Late Change Requests")
        Label6.Text = Application.Item(Session("Language") & " Number of Rejected Change Requests")
        Label11.Text = Application.Item(Session("Language") & " Number of Project Tasks")
        Label12.Text = Application.Item(Session("Language") & " Tasks Completed")
        Label8.Text = Application.Item(Session("Language") & " Tasks Completed On Time")
        Label13.Text = Application.Item(Session("Language") & " Number of Late Tasks")
        Label14.Text = Application.Item(Session("Language") & " Number of Rejected Tasks")
        Label20.Text = Application.Item(Session("Language") & " Project Incidents, Problems and Known Errors")
        Label10.Text = Application.Item(Session("Language") & " Number of Project Incidents")
        Label18.Text = Application.Item(Session("Language") & " Number of Project Problems")
        Label19.Text = Application.Item(Session("Language") & " Number of Project Known Errors")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Projects")

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        ' Errors are skipped only when Tracing is the string "False", so a failed data call does
        ' not stop the session from being abandoned. With any other value, errors propagate to the
        ' caller.
        If Session("Tracing") = "False" Then On Error Resume Next

        Dim objDataObject As Object, strResult As String

        ' Builds a filter on LockOwner, doubling any single quote so the ID stays inside the
        ' quoted literal; for example, ab'c becomes 'ab''c'.
        strResult = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        objDataObject = CreateObject("EasyAccess.biz")

        ' Passes the login type, login ID and session ID as call context alongside the table name
        ' and filter.
        Call objDataObject.EADelete("RecordLock", strResult, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objDataObject = Nothing

        ' Applies the same quote doubling to the ID passed to SaveAgentStatus.
        strResult = Replace(Session("LoginID"), "'", "''")

        objDataObject = CreateObject("EasyAccess.biz")

        Call objDataObject.SaveAgentStatus(strResult, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)

        objDataObject = Nothing

        ' Abandons the session only after both data calls, because they read login values from the
        ' session.
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:

    End Sub

    Public Function GetServerTime() As Date

        ' When Tracing is "False", a failure jumps to ErrorHandler and the function returns the
        ' default Date value instead of raising.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objDataObject As Object


        objDataObject = CreateObject("EasyAccess.biz")

        GetServerTime = objDataObject.GetServerTime()

        objDataObject = Nothing


ErrorHandler:

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' Redirects to whatever console page was stored in the session.
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click

        ' Navigates to the worklog page.
        Response.Redirect("ProjectWorklog.aspx")

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        ' Navigates to the associations page.
        Response.Redirect("ProjectAssociations.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        ' Navigates to the profile page.
        Response.Redirect("ChangeProfile.aspx")

    End Sub

End Class
