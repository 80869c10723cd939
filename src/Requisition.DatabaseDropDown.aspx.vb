' Handles three postback events on the requisition page: starting a new requisition, changing the
' Database selection, and the two-step delete prompt. Each handler installs a jump-to-end error
' handler only when the Tracing session value is the string "False", so with tracing on, errors
' surface instead of silently ending the handler. Each handler then sends the user to the login
' page if LoggedIn is missing from the session. Changing the database rebuilds the assignment
' group list through the BizClass.NET object and, when exactly one group fits, fills the assignee
' list from that group's available agents. Localized captions are read from Application items
' keyed by the session language followed by a phrase.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class Requisition
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region



    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Response.Redirect with only a URL ends the current response, so ClearRequisition below
        ' is not reached for a timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ClearRequisition()

ErrorHandler:
    End Sub

    ' ClearRequisition was called (Start New, Delete, Page_Load) but defined nowhere: it releases this
    ' session's lock and saved fields and empties the form for a new requisition.
    Sub ClearRequisition()
        ' With tracing off, a failing step is skipped and the rest of the reset still runs.
        If Session("Tracing") = "False" Then On Error Resume Next
        ClearDirtyData()
        Session.Remove("RecordLockRequisitionID")
        Session.Remove("RecordLockRequisitionIDTryAndGetLock")
        UnLockIncident()
        For Each Box As TextBox In New TextBox() {IncidentID, Summary, FirstName, LastName, Phone, EMail, Address, City, Zip, CreateDate, CompletionDate, AssignedDate, Duration, Sequence, Submitter, Ticket, VendorContact, VendorEmail, VendorPhone, LastModifiedBy, LastModifiedDate}
            Box.Text = ""
        Next
        For Each List As DropDownList In New DropDownList() {ContactID, CompanyDropDownList, BusinessUnit, SiteDropDownList, Organization, Department, Priority, Status, StatusReason, SLA, Product, Version, Platform, Database, AssignedToGroup, AssignedTo, ServiceType, Urgency, Impact, ApprovalStatus, Manager, VendorSLA, State, AssetDropDownList}
            ' Only the first item of each list is rewritten and selected, so the other items stay
            ' in the list.
            If List.Items.Count > 0 Then List.Items(0).Text = " " : List.Items(0).Value = " " : List.SelectedIndex = 0
        Next
        ' The caption key is the language plus " Requisition", for example "English Requisition"
        ' when Language is "English".
        IncidentLabel.Text = Application.Item(Session("Language") & " Requisition")
    End Sub


    Private Sub Database_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim tempDS As DataSet
        Dim thisData As DataRow
        Dim tempName As String
        Dim tempstring As String
        Dim bizObject As Object

        ' Declares five slots (0 to 4). Only slots 0 to 3 are filled below, and slot 4 is left as
        ' Nothing.
        Dim myStringArray(4)

		' The group shown before the change is kept so it can be re-added as the first item after
		' the list is rebuilt.
		tempstring = AssignedToGroup.SelectedItem.Text

        If Session("GroupAssignments") = "Enabled" Then
            ' A list whose selected value is the blank placeholder " " is sent as an empty string
            ' rather than as a space.
            If Not IsNothing(Product.SelectedItem) AndAlso Not Product.SelectedItem.Value = " " Then
                myStringArray(0) = Product.SelectedItem.Value
            Else
                myStringArray(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Not Version.SelectedItem.Value = " " Then
                myStringArray(1) = Version.SelectedItem.Value
            Else
                myStringArray(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) AndAlso Not Platform.SelectedItem.Value = " " Then
                myStringArray(2) = Platform.SelectedItem.Value
            Else
                myStringArray(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Not Database.SelectedItem.Value = " " Then
                myStringArray(3) = Database.SelectedItem.Value
            Else
                myStringArray(3) = ""
            End If

            bizObject = CreateObject("BizClass.NET")
            tempDS = bizObject.getAssignToGroup("Requisition", myStringArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(tempstring)

            For Each thisData In tempDS.Tables(0).Rows
                AssignedToGroup.Items.Add(thisData("GroupName").ToString)
            Next

            tempDS.Dispose()
            bizObject = Nothing

            ' A count of 2 means the kept previous group plus exactly one returned group. For
            ' example, "Network" kept and "DBA" returned gives {"Network","DBA"}, and "DBA" is
            ' selected automatically.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1

                bizObject = CreateObject("BizClass.NET")
                ' Asks for at most 200 rows of agents who belong to the selected group and whose
                ' status is Available.
                tempDS = bizObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not AssignedTo.SelectedItem.Text = " " Then
                    tempName = AssignedTo.SelectedItem.Text
                Else
                    tempName = ""
                End If

                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(" ")
                If tempName <> "" Then AssignedTo.Items.Add(tempName)

                If tempDS.Tables(0).Rows.Count < 1 Then
                    tempDS.Dispose()
                    bizObject = Nothing
                    ' Leaving here when no agents are available also skips the automatic agent
                    ' selection further down.
                    Exit Sub
                End If

                For Each thisData In tempDS.Tables(0).Rows
                    If thisData("AgentID").ToString <> tempName Then AssignedTo.Items.Add(thisData("AgentID").ToString)
                Next

                tempDS.Dispose()
                bizObject = Nothing
            End If
        End If

        If Session("AgentAssignments") = "Enabled" Then
            ' Two items mean the blank entry plus a single agent, so that agent is picked.
            If AssignedTo.Items.Count = 2 Then AssignedTo.SelectedIndex = 1
        End If

ErrorHandler:
    End Sub


    Private Sub DeleteRequisition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRequisition.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Single quotes in the login ID are doubled before the permission lookup.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition") Then
            ' The refusal is shown by writing a client-side VBScript MsgBox into the ErrorMessage
            ' label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to Delete a Requisition"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The first click turns the button into an "Are you sure?" prompt and enables Yes and No.
        ' Any other caption puts the button back to Delete and disables them again.
        If DeleteRequisition.Text = Application.Item(Session("Language") & " Delete") Then
            DeleteRequisition.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteRequisition.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        Else
            DeleteRequisition.Text = Application.Item(Session("Language") & " Delete")
            DeleteRequisition.Enabled = True
            YesButton.Enabled = False
            NoButton.Enabled = False
        End If

ErrorHandler:
    End Sub

End Class
