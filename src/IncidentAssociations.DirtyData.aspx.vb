Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.EventArgs
Imports System.Math
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Web.Util
Imports Microsoft.VisualBasic
Imports ADODB
Imports Crystaldecisions.CrystalReports.Engine
Imports Crystaldecisions.Web
Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets tooltips only when the language is English; other languages get none from here.
    ''' Page_Load calls it on the first load only.
    ''' </summary>
    Sub LoadTooltips()
        If Session("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for Incidents"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            ' Includes the current incident ID as it stands when this runs.
            DataGrid1.ToolTip = "List of Associations for Incident " & Session("CurrentIncident") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Incident"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            ' Search gets a tooltip a second time in this method; this text replaces the earlier
            ' one.
            Search.ToolTip = "Click here to Search for items to Associate with this Incident"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If
    End Sub
    ''' <summary>
    ''' Copies the form into session keys before the page is left, so RestoreDirtyData can refill it
    ''' on return. On Error Resume Next lets each later step run even if an earlier one fails.
    ''' </summary>
    Sub SaveDirtyData()
        On Error Resume Next
        ' Dropdowns are saved by their selected item's text, and only when an item is selected;
        ' Remove then Add replaces any older value.
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("IncidentAssociatedEAModule")
            Session.Add("IncidentAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        ' A TextBox returns an empty string rather than Nothing, so this check passes and empty
        ' text is saved too, overwriting the previous value.
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("IncidentAssociatedEAModuleID")
            Session.Add("IncidentAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("IncidentAssociatedItem")
            Session.Add("IncidentAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("IncidentAssociatedType")
            Session.Add("IncidentAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("IncidentAssociatedStatus")
            Session.Add("IncidentAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("IncidentAssociatedDescription")
            Session.Add("IncidentAssociatedDescription", Description.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("IncidentPrimaryDescription")
            Session.Add("IncidentPrimaryDescription", PrimaryDescription.Text)
        End If
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("IncidentEAModule")
            Session.Add("IncidentEAModule", EAModule.SelectedItem.Text)
        End If
        ' Search text is saved as typed; RestoreDirtyData puts it back only after the criteria
        ' list has been rebuilt.
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("IncidentSearchCriteria")
            Session.Add("IncidentSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("IncidentPreSavedCriteria")
            Session.Add("IncidentPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' Saved as a Boolean rather than text, and RestoreDirtyData assigns it straight back to
        ' Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("IncidentGlobalCriteria")
            If GlobalCriteria.Checked Then
                Session.Add("IncidentGlobalCriteria", True)
            Else
                Session.Add("IncidentGlobalCriteria", False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refills the form from the keys SaveDirtyData wrote. Page_Load calls it last on a first load,
    ''' after the dropdowns are filled, so the lists have items to match. With tracing "False" any
    ''' error jumps to L0 and skips the remaining steps.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim DS As dataset
        Dim DR As DataRow
        Dim obj As Object
        If Not IsNothing(Session("IncidentAssociatedEAModule")) Then
            ' Looks up the saved text as an item value; the module items are added from plain
            ' strings, so text and value are the same. With no match IndexOf returns -1, which
            ' clears the selection.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("IncidentAssociatedEAModule")))
        End If
        If Not IsNothing(Session("IncidentAssociatedEAModuleID")) Then
            ' Text boxes are set directly; a key that was never saved leaves the field as it is.
            EAModuleID.Text = Session("IncidentAssociatedEAModuleID")
        End If
        If Not IsNothing(Session("IncidentAssociatedItem")) Then
            AssociatedDescription.Text = Session("IncidentAssociatedItem")
        End If
        If Not IsNothing(Session("IncidentGlobalCriteria")) Then
            GlobalCriteria.Checked = Session("IncidentGlobalCriteria")
        End If
        If Not IsNothing(Session("IncidentAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("IncidentAssociatedType")))
        End If
        If Not IsNothing(Session("IncidentAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("IncidentAssociatedStatus")))
        End If
        If Not IsNothing(Session("IncidentAssociatedDescription")) Then
            Description.Text = Session("IncidentAssociatedDescription")
        End If
        If Not IsNothing(Session("IncidentPrimaryDescription")) Then
            PrimaryDescription.Text = Session("IncidentPrimaryDescription")
        End If
        If Not IsNothing(Session("IncidentEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("IncidentEAModule")))
        End If
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            obj = CreateObject("BizClass.NET")
            ' Same filter as in EAModule_SelectedIndexChanged: global criteria plus the user's own
            ' for the restored module, quotes doubled, at most 999, sorted by name. It has to run
            ' before the saved criteria are selected below, since that lookup searches these
            ' items.
            DS = obj.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' Blank first entry, as in the list built on a module change.
            PreSavedCriteria.Items.Add(" ")
            For Each DR In DS.Tables(0).Rows
                If Not IsDBNull(DR("Criteria")) Then
                    PreSavedCriteria.Items.Add(New ListItem(DR("Criteria").ToString, DR("CriteriaID").ToString))
                End If
            Next
            ' Disposes the data set and drops the late-bound object.
            DS.Dispose()
            obj = Nothing
        End If
        If Not IsNothing(Session("IncidentSearchCriteria")) Then
            SearchCriteria.Text = Session("IncidentSearchCriteria")
        End If
        If Not IsNothing(Session("IncidentPreSavedCriteria")) Then
            ' The count check guards the case where the list was never filled; the match is by
            ' text because SaveDirtyData saved the item text.
            If PreSavedCriteria.Items.Count > 0 Then
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("IncidentPreSavedCriteria")))
            End If
        End If
L0:
    End Sub
    ''' <summary>
    ''' Removes each of the eleven keys SaveDirtyData writes, so the next first load has nothing to
    ''' restore.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("IncidentAssociatedEAModule")
        Session.Remove("IncidentAssociatedEAModuleID")
        Session.Remove("IncidentAssociatedItem")
        Session.Remove("IncidentAssociatedType")
        Session.Remove("IncidentAssociatedStatus")
        Session.Remove("IncidentAssociatedDescription")
        Session.Remove("IncidentEAModule")
        Session.Remove("IncidentSearchCriteria")
        Session.Remove("IncidentPreSavedCriteria")
        Session.Remove("IncidentPrimaryDescription")
        Session.Remove("IncidentGlobalCriteria")
    End Sub
    ''' <summary>
    ''' Saves the form, then sets StartNewIncident to the string "True" before going to
    ''' Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        SaveDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' Both redirect flags are written on each click, Open "True" and Priority1 "False", so a value
    ''' from an earlier click cannot remain; the search grid page key is removed before going to
    ''' Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' The mirror of LinkButton2_Click: Priority1 "True" and Open "False".
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Each handler of this kind saves the form before redirecting. With tracing "False", the
    ''' redirect's ThreadAbortException lands on L0 and the handler ends there.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
L0:
    End Sub

    Private Sub IncidentSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentSearch.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Search.aspx")
L0:
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Incident.aspx")
L0:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Worklog.aspx")
L0:
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Attachments.aspx")
L0:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Audit.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Unlike the handlers above, this one and the two after it do not call SaveDirtyData, so the
    ''' form values are not kept for the return trip.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Response.Redirect("IncidentConsole.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Leaves without saving form values, like IncidentConsole_Click.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Response.Redirect("IncidentImpactedAreas.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Also leaves without saving form values.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Response.Redirect("IncidentResolution.aspx")
L0:
    End Sub

End Class
