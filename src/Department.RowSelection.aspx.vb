Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.Data.DataSet
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Util
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls


Partial Public Class Department
    Inherits System.Web.UI.Page


	''' <summary>
	''' Handles link clicks in DataGrid1. Each known CommandName saves return state in the session
	''' and redirects; an unknown name falls through and does nothing.
	''' </summary>
	Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
		' Errors jump to PROC_EXIT only when Tracing is exactly "False"; any other value leaves
		' them unhandled so they surface.
		If Session("Tracing") = "False" Then On Error GoTo PROC_EXIT

		If e.CommandName = "DepartmentID_Click" Then 'Department link clicked
			Dim strDepartmentID As String
			' ItemIndex is the row's position on the current grid page, so DataKeys gives the key
			' of the row that was clicked.
			strDepartmentID = DataGrid1.DataKeys(e.Item.ItemIndex)

			'Used to highlight the datagrid line the user clicked on when they return
			Session.Remove("HighlightedDepartmentDatagridID")
			' This index counts from the top of the current page only, so it is restored together
			' with DepartmentPageIndex.
			Session.Add("HighlightedDepartmentDatagridID", e.Item.ItemIndex)

			Session.Remove("RecordLockDepartmentID") 'Remove the session variable so it can be repopulated on department.aspx
			Session.Add("RecordLockDepartmentID", strDepartmentID)

			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			ClearDirtyData()
			' Response.Redirect ends the request, so no later If block runs after a match, and all
			' session writes and clearing must come before it.
			Response.Redirect("Department.aspx")
		End If

		If e.CommandName = "AttachmentID_Click" Then 'Attachment link clicked
			Dim strAttachmentID As String
			strAttachmentID = DataGrid1.DataKeys(e.Item.ItemIndex)

			'Used to highlight the datagrid line the user clicked on when they return
			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Add("HighlightedDepartmentDatagridID", e.Item.ItemIndex)

			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Response.Redirect("Department.aspx")

		End If

		If e.CommandName = "AttributeID_Click" Then
			Dim strAttributeID As String
			strAttributeID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Add("HighlightedDepartmentDatagridID", e.Item.ItemIndex)

			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockDepartmentAttributeID")
			Session.Add("RecordLockDepartmentAttributeID", strAttributeID)

			Response.Redirect("Department.aspx")

		End If

		If e.CommandName = "JournalEntryID_Click" Then

			Dim strJournalEntryID As String
			strJournalEntryID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Add("HighlightedDepartmentDatagridID", e.Item.ItemIndex)

			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockDepartmentJournalEntryID")
			Session.Add("RecordLockDepartmentJournalEntryID", strJournalEntryID)

			Response.Redirect("Department.aspx")

		End If

		' Unlike the department links, this stores no highlighted row, so no line is highlighted
		' on return from an incident.
		If e.CommandName = "IncidentID_Click" Then
			Dim bizObject As bizClass
			Dim strDepartmentIncidentID As String
			With DataGrid1
				strDepartmentIncidentID = .DataKeys(e.Item.ItemIndex)

				Session.Remove("HighlightedDepartmentDatagridID")
				bizObject = New bizClass
				' The incident's pending edits are cleared on a fresh bizClass before the incident
				' page opens.
				bizObject.ClearIncidentDirtyData()
				bizObject = Nothing

				Session.Remove("DepartmentPageIndex")
				Session.Add("DepartmentPageIndex", .CurrentPageIndex)

				Session.Remove("RecordLockIncidentIDTryAndGetLock")
				' Incident.aspx is handed this ID as the record to try to lock.
				Session.Add("RecordLockIncidentIDTryAndGetLock", strDepartmentIncidentID)

				' Lock and worklog keys from any earlier incident are dropped so they do not carry
				' over to the newly opened one.
				Session.Remove("IncidentLocked")

				'Clear the animated icons session vars
				Session.Remove("HighlightedWorklogEntry")
				Session.Remove("HighlightedWorklogDate")
				Session.Remove("HighlightedWorklogDuration")
				Session.Remove("HighlightedWorklog")

				'Clear the worklog recordlock
				Session.Remove("RecordLockWorklogID")

				Session.Remove("Priority1Redirect")
				Session.Remove("OpenIncidentRedirect")

			End With
			Response.Redirect("Incident.aspx")

		End If

		If e.CommandName = "ChangeID_Click" Then
			Dim strDepartmentChangeID As String
			strDepartmentChangeID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockChangeID")  'Use for highlighting and sorting off the correct row when we come back
			Session.Add("RecordLockChangeID", strDepartmentChangeID)

			Session.Remove("RecordLockChangeIDTryAndGetLock")

			' Both change keys hold the same ID: one for the lock attempt, one for the row to
			' return to.
			Session.Add("RecordLockChangeIDTryAndGetLock", strDepartmentChangeID)

			' Pending change edits are cleared so they do not carry onto the opened record.
			ClearChangeDirtyData()
			Response.Redirect("Change.aspx")
		End If

		If e.CommandName = "ProjectID_Click" Then
			Dim strDepartmentProjectID As String
			strDepartmentProjectID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockProjectID")  'Use for highlighting and sorting off the correct row when we come back
			Session.Add("RecordLockProjectID", strDepartmentProjectID)

			Session.Remove("RecordLockProjectIDTryAndGetLock")

			Session.Add("RecordLockProjectIDTryAndGetLock", strDepartmentProjectID)
			' Pending project edits are cleared before the project page opens.
			ClearProjectDirtyData()

			Response.Redirect("Project.aspx")
		End If

		If e.CommandName = "AssetID_Click" Then
			Dim strDepartmentAssetID As String
			strDepartmentAssetID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockAssetID")
			Session.Add("RecordLockAssetID", strDepartmentAssetID)

			Session.Remove("RecordLockAssetIDTryAndGetLock")
			Session.Add("RecordLockAssetIDTryAndGetLock", strDepartmentAssetID)
			' Pending asset edits are cleared before the asset page opens.
			ClearAssetDirtyData()

			Response.Redirect("Asset.aspx")
		End If

		If e.CommandName = "AuditID_Click" Then
			Dim strDepartmentAuditID As String
			strDepartmentAuditID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Response.Redirect("Department.aspx")
		End If

		If e.CommandName = "CategorizationID_Click" Then
			Dim strDepartmentCategorizationID As String
			strDepartmentCategorizationID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Remove("DepartmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Session.Remove("RecordLockCategorizationID")
			Session.Add("RecordLockCategorizationID", strDepartmentCategorizationID)

			' Categorization keeps a single session key and clears no pending edits before
			' opening.
			Response.Redirect("Categorization.aspx")
		End If

		If e.CommandName = "AssociationID_Click" Then
			Dim strAssociationID As String
			strAssociationID = DataGrid1.DataKeys(e.Item.ItemIndex)

			Session.Remove("HighlightedDepartmentDatagridID")
			Session.Add("HighlightedDepartmentDatagridID", e.Item.ItemIndex)

			Session.Remove("DeparmentPageIndex") 					'Remember the datagrid pageindex so we can restore it when the user returns
			Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)

			Response.Redirect("Department.aspx")

		End If
PROC_EXIT:
	End Sub

End Class
