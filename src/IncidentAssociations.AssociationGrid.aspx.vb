Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationSettings
Partial Public Class IncidentAssociations
	Inherits System.Web.UI.Page


	Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
		If Session("Tracing") = "False" Then
			' The handler is set only when Tracing is "False". Otherwise errors are raised as
			' normal.
			On Error GoTo Err_Renamed
		End If

		'Sign the user off of the system and kill the current session.
		Session.Abandon()
		Response.Redirect("Login.aspx")

Err_Renamed: 
	End Sub

	Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		' Saved first because the redirect ends the request and anything after it does not run.
		SaveDirtyData()

		Response.Redirect("Incident.aspx")
	End Sub

	Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
		'Save all the dirty data

		SaveDirtyData()

		Response.Redirect(Session("ConsolePage"))
	End Sub

	Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
		'Save all the dirty data

		SaveDirtyData()
		Response.Redirect("ChangeProfile.aspx")
	End Sub


	Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
		' Set CurrentPageIndex to the page the user clicked.
		DataGrid1.CurrentPageIndex = e.NewPageIndex

		'Clear and then set the page index variable.
		Session.Remove("IncidentAssociationsPageIndex")
		' Kept in session so it survives the redirect in DataGrid1_Click.
		Session.Add("IncidentAssociationsPageIndex", DataGrid1.CurrentPageIndex)

		' Rebind the data.
		BindData()
	End Sub

	Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
		Dim DG1Key As String
		Dim DG1ModuleKey As String
		Dim DG1ModuleID As String

		'Check to see which item was clicked
		If e.CommandName = "AssociationID_Click" Then
			'Grab datakey in a variable for dynamic datagrid
			DG1Key = DataGrid1.DataKeys(e.Item.ItemIndex)

			'Clear and then set the page index variable.
			Session.Remove("IncidentAssociationsPageIndex")
			Session.Add("IncidentAssociationsPageIndex", DataGrid1.CurrentPageIndex)

			'Clear and then set the current ID - could be anything
			Session.Remove("RecordLockIncidentAssociationID")
			' Cells(5) is the hidden AssociationID column and Cells(7) the hidden
			' Primary/Secondary type.
			Session.Add("RecordLockIncidentAssociationID", e.Item.Cells(5).Text)

			'Clear and then set the palette
			Session.Remove("HighlightedIncidentAssociationID")
			Session.Add("HighlightedIncidentAssociationID", e.Item.ItemIndex)

			'Clear and then set the item order 
			Session.Remove("IncidentAssociationOrder")
			Session.Add("IncidentAssociationOrder", e.Item.Cells(7).Text)

			'Redirect to the desired page
			Response.Redirect("IncidentAssociations.aspx")

		End If

		If e.CommandName = "C1_Click" Then
			DG1ModuleKey = Datagrid2.DataKeys(e.Item.ItemIndex)

			'Set the page during navigation
			'Clear and then set the page index variable.
			Session.Remove("IncidentAssociationsDatagrid2PageIndex")
			Session.Add("IncidentAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

			' Item 0 is relabelled with the current module rather than a matching item being
			' selected.
			AssociatedEAModule.SelectedIndex = 0
			AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
			AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
			EAModuleID.Text = DG1ModuleKey
			AssociatedID.Text = Session("CurrentIncident")
			AssociatedDescription.Text = e.Item.Cells(1).Text

			'Highlight the selected item
			Datagrid2.SelectedIndex = e.Item.ItemIndex

			'Highlight the selected item
			Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
			Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White

			'Insure the primary description is set (could have been lost in the back/forward/refresh shuffle)
			If Not IsNothing(Session("IncidentSummary")) Then
				PrimaryDescription.Text = Session("IncidentSummary")
			Else
				' Falls back to the localized word for Incident plus the number, for example
				' "Incident 42".
				PrimaryDescription.Text = Application(Session("Language") & " Incident") & " " & _
				Session("CurrentIncident")
			End If

			'Clear and then set the palette
			Session.Remove("IncidentHighlightedModuleAssociationID")
			Session.Add("IncidentHighlightedModuleAssociationID", e.Item.ItemIndex)

			'Now rebind the data
			BindData2()
		End If

		'Change to an edit page if required
		If e.CommandName = "Description_Click" Then
			' The key doubles as a module name. It picks which dirty data to clear, builds the
			' session keys and names the target page, so "Problem" gives RecordLockProblemID and
			' Problem.aspx. A key not listed below clears nothing but still redirects.
			DG1Key = DataGrid1.DataKeys(e.Item.ItemIndex)
			DG1ModuleID = e.Item.Cells(2).Text
			Dim BizObj As bizClass
			If DG1Key = "Incident" Then
				BizObj = New bizClass
				BizObj.ClearIncidentDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Problem" Then
				BizObj = New bizClass
				BizObj.ClearProblemDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "KnownError" Then
				BizObj = New bizClass
				BizObj.ClearKnownErrorDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Change" Then
				BizObj = New bizClass
				BizObj.ClearChangeDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Task" Then
				BizObj = New bizClass
				BizObj.ClearTaskDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Asset" Then
				BizObj = New bizClass
				BizObj.ClearAssetDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Component" Then
				BizObj = New bizClass
				BizObj.ClearComponentDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Software" Then
				BizObj = New bizClass
				BizObj.ClearSoftwareDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Requisition" Then
				BizObj = New bizClass
				BizObj.ClearRequisitionDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "PurchaseOrder" Then
				BizObj = New bizClass
				BizObj.ClearPurchaseOrderDirtyData()
				BizObj = Nothing
			End If

			If DG1Key = "Project" Then
				BizObj = New bizClass
				BizObj.ClearProjectDirtyData()
				BizObj = Nothing
			End If

			'Clear and then set the page index variable.
			Session.Remove("IncidentAssociationsPageIndex")

			'Remove any locks on the dirty data
			Session.Remove("RecordLock" & DG1Key & "IDTryAndGetLock")
			' Both keys get the same module ID.
			Session.Add("RecordLock" & DG1Key & "IDTryAndGetLock", DG1ModuleID)

			'Clear and then set the current ID - could be anything
			Session.Remove("RecordLock" & DG1Key & "ID")
			Session.Add("RecordLock" & DG1Key & "ID", DG1ModuleID)

			'Redirect to the desired page
			Response.Redirect(DG1Key & ".aspx")
		End If
	End Sub

	Public Sub BindData()
		If Session("Tracing") = "False" Then
			On Error GoTo Err_Renamed
		End If
		'Use the EAGet method from the Biz object layer

		Dim ds As DataSet
		Dim dcGrid1C2 As System.Web.UI.WebControls.BoundColumn
		Dim dcGrid1C3 As System.Web.UI.WebControls.ButtonColumn
		Dim dcGrid1C4 As System.Web.UI.WebControls.BoundColumn
		Dim dcGrid1C1 As System.Web.UI.WebControls.BoundColumn
		Dim obj As Object
		Dim dcGrid1C5 As System.Web.UI.WebControls.BoundColumn
		Dim dcGrid1C6 As System.Web.UI.WebControls.BoundColumn
		Dim dcGrid1C7 As System.Web.UI.WebControls.ButtonColumn
		Dim dcGrid1C8 As System.Web.UI.WebControls.BoundColumn
		Dim intPageRecordCnt As Integer

		Dim strGet As String
		Dim objMax As Object
		Dim lngIncidentID As Long

		' Throws if the session value is missing or not a number. With tracing off, control jumps
		' to Err_Renamed and the grid is left unbound.
		lngIncidentID = Long.Parse(CStr(Session("RecordLockIncidentID")))

		' strGet is the where clause of the select EAGet builds, followed by a second select
		' joined by Union. That select finds rows where this incident is the associated side and
		' marks them 'Primary'. Its columns must match the EAGet list C1 to C8 and CreateDate in
		' number and order, or the Union fails.
		strGet = " (EAModule = 'Incident' And EAModuleID = " & lngIncidentID & ") "
		strGet += " Union "
		strGet += "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
		" PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
		" from Association where ( AssociatedEAModule = 'Incident' And AssociatedEAModuleID = " & lngIncidentID & ")"

		objMax = Session("MaxRows")

		' Late-bound object, so its members are resolved at run time. That only compiles with
		' Option Strict Off.
		obj = CreateObject("BizClass.NET")
		ds = obj.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, " & _
		"AssociatedEAModuleID as C4, " & _
		"SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", strGet, objMax, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		' Total rows returned across all pages, used as the "of N" count, not the rows on this
		' page.
		intPageRecordCnt = ds.Tables(0).Rows.Count

		'Clear out the old columns from the grid to prevent duplicates
		DataGrid1.Columns.Clear()

		'Add more columns
		dcGrid1C2 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C2.HeaderText = Application(Session("Language") & " Association Type")
		dcGrid1C2.DataField = "C2"
		DataGrid1.Columns.Add(dcGrid1C2)

		'Add more columns
		dcGrid1C3 = New System.Web.UI.WebControls.ButtonColumn
		dcGrid1C3.HeaderText = Application(Session("Language") & " Module")
		dcGrid1C3.DataTextField = "C3"
		dcGrid1C3.CommandName = "Description_Click"
		dcGrid1C3.ItemStyle.ForeColor = System.Drawing.Color.Blue
		DataGrid1.Columns.Add(dcGrid1C3)

		'Add more columns
		dcGrid1C4 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C4.HeaderText = Application(Session("Language") & " ID")
		dcGrid1C4.DataField = "C4"
		DataGrid1.Columns.Add(dcGrid1C4)

		'Add more columns
		dcGrid1C5 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C5.HeaderText = Application(Session("Language") & " Item Description")
		dcGrid1C5.DataField = "C5"
		DataGrid1.Columns.Add(dcGrid1C5)

		'Add more columns
		dcGrid1C6 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C6.HeaderText = Application(Session("Language") & " Status")
		dcGrid1C6.DataField = "C6"
		DataGrid1.Columns.Add(dcGrid1C6)

		'Add more columns
		dcGrid1C1 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C1.HeaderText = Application(Session("Language") & " ID")
		dcGrid1C1.DataField = "C1"
		dcGrid1C1.Visible = False
		DataGrid1.Columns.Add(dcGrid1C1)
		'Add more columns
		dcGrid1C7 = New System.Web.UI.WebControls.ButtonColumn
		dcGrid1C7.HeaderText = Application(Session("Language") & " Modify")
		dcGrid1C7.DataTextField = "C7"
		dcGrid1C7.CommandName = "AssociationID_Click"
		dcGrid1C7.ItemStyle.ForeColor = System.Drawing.Color.Blue
		dcGrid1C7.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)
		DataGrid1.Columns.Add(dcGrid1C7)

		dcGrid1C8 = New System.Web.UI.WebControls.BoundColumn
		dcGrid1C8.HeaderText = Application(Session("Language") & " Type")
		dcGrid1C8.DataField = "C8"
		dcGrid1C8.Visible = False
		DataGrid1.Columns.Add(dcGrid1C8)


		DataGrid1.DataSource = ds.Tables(0)

		DataGrid1.DataBind()

		' With no rows, the pager label and the grid are hidden.
		If DataGrid1.Items.Count = 0 Then ' there are no records in the data grid
			PageLabel1.Visible = False

			DataGrid1.Visible = False

			' When no SearchCriteria or the same as ListOrder we know that the user made a selection on the console
			'	instead of executing a SearchLink
			If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
				'do not display unknown number found
				NumFoundLabel.Text = ""
			Else
				NumFoundLabel.Text = ""
			End If

		Else

			' CurrentPageIndex is zero-based, so 1 is added for display.
			PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount

			' Show the page numbers stuff
			PageLabel1.Visible = True
			PageLabel1.ForeColor = System.Drawing.Color.White

			DataGrid1.Visible = True
			'Label showing records displayed
			Dim intRecordNumFirst As Integer
			Dim intRecordNumLast As Integer

			' Assumes pages of five rows. For page index 2 the first record is (2 + 1) * 5 - 4 =
			' 11, and with 3 rows shown the last is 11 + 3 - 1 = 13.
			intRecordNumFirst = (DataGrid1.CurrentPageIndex + 1) * 5 - 4
			intRecordNumLast = intRecordNumFirst + DataGrid1.Items.Count - 1
			NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & intRecordNumFirst & "-" & intRecordNumLast & " " & Application(Session("Language") & " Of") & " " & intPageRecordCnt & " "
			NumFoundLabel.ForeColor = System.Drawing.Color.White

		End If

		ds.Dispose()
		obj = Nothing
		'Error handling code 
Err_Renamed: 
	End Sub


	Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
		' Set CurrentPageIndex to the page the user clicked.
		Datagrid2.CurrentPageIndex = e.NewPageIndex

		'Clear and then set the page index variable.
		Session.Remove("IncidentAssociationsDatagrid2PageIndex")
		Session.Add("IncidentAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

		' Rebind the data.
		BindData2()
	End Sub

	Public Sub Datagrid2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

		Dim DG2C1 As String

		If e.CommandName = "C1_Click" Then
			'Grab datakey in a variable for dynamic datagrid
			DG2C1 = Datagrid2.DataKeys(e.Item.ItemIndex)
			AssociatedEAModule.SelectedIndex = 0
			AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
			EAModuleID.Text = DG2C1
		End If
	End Sub

End Class
