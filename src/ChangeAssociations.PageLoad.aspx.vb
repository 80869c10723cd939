' Builds the change-associations page on each load: it applies session tracing and locale, sends
' contact logins away, and paints the related-record buttons of a locked change with their counts.
' It fills the module, association-type and status lists once, rebinds the main grid with its
' saved page and highlighted row, and, on first load, fills the edit fields from a locked
' association. Session keys carry the state: the locked change and association IDs, the order of
' the association, and grid page indexes. Steps run in a fixed order, and any runtime error jumps
' to the closing label, which skips whatever remains.
#Region " Imports "
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports Microsoft.VisualBasic
#End Region

Partial Public Class ChangeAssociations
	Inherits System.Web.UI.Page

#Region " Page Load "

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		' Any runtime error below jumps to PageError at the end, so later steps are skipped and
		' the page renders with whatever was set up to that point.
		On Error GoTo PageError
		'Put user code to initialize the page here

		'Check for Tracing
		If Session("Tracing") = "False" Then
			'Don't do anything
		Else
			' Only the exact string "False" keeps tracing off; any other value, including an unset
			' session entry, turns it on.
			Trace.IsEnabled = True	 'Turns Tracing On
		End If

		If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
			' Contact-type logins never see this page and are sent to the page held in
			' Session("ConsolePage").
			Response.Redirect(Session("ConsolePage"))
		End If

		' Cleared on every pass so an error text from an earlier request does not linger.
		ErrorMessage.Text = ""
		'Set the LCID with each pass through Page Load
		If Not IsNothing(Session("LCID")) Then
			' An LCID of 0 is skipped and the session keeps its current culture, which governs
			' date and number conversions in this request.
			If Session("LCID") <> 0 Then
				Session.LCID = Session("LCID")
			End If
		End If

		Dim EA As Object
		Dim oRs As New ADODB.Recordset
		' With a locked change, its ID becomes the current change, and each block below counts one
		' kind of related record to label its button.
		If Not IsNothing(Session("RecordLockChangeID")) Then
			Session.Remove("CurrentChange")
			Session.Add("CurrentChange", Session("RecordLockChangeID"))

			Dim dsTemp As New DataSet
			EA = CreateObject("BizClass.NET")
			' Each block follows one pattern: if any rows come back, the control turns dark blue
			' and bold and shows the count with a singular or plural term, looked up as the
			' session language plus a space plus the term; with no rows the control keeps its
			' markup text. For example, 3 rows in English give "3 " followed by
			' Application("English Worklogs").
			dsTemp = EA.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				WorkLog.ForeColor = System.Drawing.Color.DarkBlue
				WorkLog.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					WorkLog.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklog")
				Else
					WorkLog.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklogs")
				End If
			End If
			' The DataSet and the created object are released after every block and then created
			' again for the next count.
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			dsTemp = EA.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				ImpactedAreasButton.ForeColor = System.Drawing.Color.DarkBlue
				ImpactedAreasButton.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					ImpactedAreasButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Impacted Area")
				Else
					ImpactedAreasButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Impacted Areas")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			dsTemp = EA.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				TasksButton.ForeColor = System.Drawing.Color.DarkBlue
				TasksButton.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					TasksButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Task")
				Else
					TasksButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Tasks")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			dsTemp = EA.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				ApprovalsButton.ForeColor = System.Drawing.Color.DarkBlue
				ApprovalsButton.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					ApprovalsButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approval")
				Else
					ApprovalsButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approvals")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			dsTemp = EA.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				Finances.ForeColor = System.Drawing.Color.DarkBlue
				Finances.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					Finances.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finance")
				Else
					Finances.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finances")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			' Associations are counted from both sides, whether the change is the primary record
			' or the associated one.
			dsTemp = EA.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				Associations.ForeColor = System.Drawing.Color.DarkBlue
				Associations.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					Associations.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Association")
				Else
					Associations.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Associations")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			dsTemp = EA.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				Attachments.ForeColor = System.Drawing.Color.DarkBlue
				Attachments.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					Attachments.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachment")
				Else
					Attachments.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachments")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			' Audit rows match the change on the ID column rather than EAModuleID.
			dsTemp = EA.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				Me.Audit.ForeColor = System.Drawing.Color.DarkBlue
				Me.Audit.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					Me.Audit.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audit")
				Else
					Me.Audit.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audits")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing

			EA = CreateObject("BizClass.NET")
			' Attribute rows are labelled with the "Request Field" terms.
			dsTemp = EA.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If dsTemp.Tables(0).Rows.Count > 0 Then
				Attributes.ForeColor = System.Drawing.Color.DarkBlue
				Attributes.Font.Bold = True
				If dsTemp.Tables(0).Rows.Count = 1 Then
					Attributes.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Request Field")
				Else
					Attributes.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Request Fields")
				End If
			End If
			dsTemp.Dispose()
			EA = Nothing
		End If

		If Not IsNothing(Session("CurrentChange")) Then
			' With no current change, only the generic heading is set and the description label
			' keeps its markup text.
			AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Change") & " " & Session("CurrentChange")
			PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Change") & " " & Session("CurrentChange")
		Else
			AssociationLabel.Text = Application.Item(Session("Language") & " Change Associations")
		End If

		If Not Page.IsPostBack Then
			' Tooltips and translation are set on first load only, since the controls keep them
			' across postbacks.
			LoadTooltips()
		End If

		If Session("Language") <> "English" And Page.IsPostBack = False Then
			Translate()
		End If

		' The lists are filled only while empty, which happens on first load; on postbacks they
		' keep their items. The blank first item is the no-selection entry at index 0 of each
		' list.
		If EAModule.Items.Count < 1 Then
			EAModule.Items.Add(" ")
			AssociatedEAModule.Items.Add(" ")
			EA = CreateObject("EasyAccess.biz")
			' This EAGet returns an ADODB recordset; both module lists get the same names, those
			' with Status 'Licensed'.
			oRs = EA.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not oRs.EOF Then oRs.MoveFirst()
			Do While Not oRs.EOF
				EAModule.Items.Add(oRs.Fields("EAModule").Value)
				AssociatedEAModule.Items.Add(oRs.Fields("EAModule").Value)
				oRs.MoveNext()
			Loop
			oRs.Close()
			EA = Nothing
		End If

		If AssociationType.Items.Count < 1 Then
			AssociationType.Items.Add(" ")

			EA = CreateObject("EasyAccess.biz")
			' The field-list text holds a union whose second select swaps the two columns, so each
			' type pair can appear in both directions under the same Valid, Change-or-Global
			' filter.
			oRs = EA.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Change' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Change' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If Not oRs.EOF Then oRs.MoveFirst()
			Do While Not oRs.EOF
				AssociationType.Items.Add(oRs.Fields("C1").Value)
				' Add sets both text and value to C1; the value is then replaced with C2, so each
				' item shows one type and carries its counterpart.
				AssociationType.Items(AssociationType.Items.Count - 1).Text = oRs.Fields("C1").Value
				AssociationType.Items(AssociationType.Items.Count - 1).Value = oRs.Fields("C2").Value
				oRs.MoveNext()
			Loop
			oRs.Close()
			EA = Nothing

		End If

		If Status.Items.Count < 1 Then
			Status.Items.Add(" ")
			EA = CreateObject("EasyAccess.biz")
			' The status list comes from a separate call for the "Association" list.
			oRs = EA.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not oRs.EOF Then oRs.MoveFirst()
			Do While Not oRs.EOF
				Status.Items.Add(oRs.Fields("Status").Value)
				oRs.MoveNext()
			Loop
			oRs.Close()
			EA = Nothing
		End If

		'Apply the current DataGrid Page Index if not first pass
		If Not IsNothing(Session("ChangeAssociationsPageIndex")) Then
			' The saved page index is applied before BindData so that the bind shows the page the
			' user was on.
			DataGrid1.CurrentPageIndex = Session("ChangeAssociationsPageIndex")
		End If

		'Perform DataBind on all objects on the Form (static & datagrid)
		BindData()

		'Apply the current Highlighted DataItem to the DataGrid on Postbacks
		If Not IsNothing(Session("HighlightedChangeAssociationID")) Then
			' The highlight is applied after BindData, because binding rebuilds the grid items and
			' would drop colours set earlier.
			DataGrid1.SelectedIndex = Session("HighlightedChangeAssociationID")

			'Force the Selected DataItem to be highlighted
			DataGrid1.SelectedItem.BackColor = Color.Gray
			DataGrid1.SelectedItem.ForeColor = Color.White
		End If

		'IF RECORD LOCKED THEN LOAD DETAILS SPECIFIC INFORMATION
		If Not IsNothing(Session("RecordLockChangeAssociationID")) And Page.IsPostBack = False Then
			EA = CreateObject("EasyAccess.biz")
			' A row is read only when the recordset is not at EOF; with no row, the fields stay
			' blank, but the ID and button texts below are still set.
			oRs = EA.EAGet("Association", "*", "AssociationID =" & Session("RecordLockChangeAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not oRs.EOF Then oRs.MoveFirst()
			If Not oRs.EOF Then
				' The two branches mirror each other, swapping the primary and associated columns
				' according to which side of the stored association the current change is on.
				If Session("ChangeAssociationOrder") = "Primary" Then

					If Not IsDBNull(oRs.Fields("AssociatedEAModuleID").Value) Then
						AssociatedID.Text = oRs.Fields("AssociatedEAModuleID").Value
					End If

					If Not IsDBNull(oRs.Fields("EAModule").Value) Then
						' When FindByText finds no item it returns Nothing, IndexOf then gives -1,
						' and the list is left with no selection.
						AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(oRs.Fields("EAModule").Value))
					End If

					If Not IsDBNull(oRs.Fields("PrimaryDescription").Value) Then
						AssociatedDescription.Text = oRs.Fields("PrimaryDescription").Value
					End If

					If Not IsDBNull(oRs.Fields("Description").Value) Then
						Description.Text = oRs.Fields("Description").Value
					End If

					If Not IsDBNull(oRs.Fields("SecondaryDescription").Value) Then
						PrimaryDescription.Text = oRs.Fields("SecondaryDescription").Value
					End If

					If Not IsDBNull(oRs.Fields("EAModuleID").Value) Then
						EAModuleID.Text = oRs.Fields("EAModuleID").Value
					End If

					If Not IsDBNull(oRs.Fields("PrimaryAssociationType").Value) Then
						AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(oRs.Fields("PrimaryAssociationType").Value))
					End If

					If Not IsDBNull(oRs.Fields("Status").Value) Then
						Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(oRs.Fields("Status").Value))
					End If
				Else

					If Not IsDBNull(oRs.Fields("EAModuleID").Value) Then
						AssociatedID.Text = oRs.Fields("EAModuleID").Value
					End If

					If Not IsDBNull(oRs.Fields("AssociatedEAModule").Value) Then
						AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(oRs.Fields("AssociatedEAModule").Value))
					End If

					If Not IsDBNull(oRs.Fields("SecondaryDescription").Value) Then
						AssociatedDescription.Text = oRs.Fields("SecondaryDescription").Value
					End If

					If Not IsDBNull(oRs.Fields("Description").Value) Then
						Description.Text = oRs.Fields("Description").Value
					End If

					If Not IsDBNull(oRs.Fields("PrimaryDescription").Value) Then
						PrimaryDescription.Text = oRs.Fields("PrimaryDescription").Value
					End If

					If Not IsDBNull(oRs.Fields("AssociatedEAModuleID").Value) Then
						EAModuleID.Text = oRs.Fields("AssociatedEAModuleID").Value
					End If

					If Not IsDBNull(oRs.Fields("SecondaryAssociationType").Value) Then
						AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(oRs.Fields("SecondaryAssociationType").Value))
					End If

					If Not IsDBNull(oRs.Fields("Status").Value) Then
						Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(oRs.Fields("Status").Value))
					End If
				End If
			End If
			oRs.Close()
			EA = Nothing

			' The hidden ID and the renamed buttons put the form into modify mode for this
			' association.
			AssociationDBID.Text = Session("RecordLockChangeAssociationID")
			AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
			DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")

			'DISABLE CONTROLS THAT SHOULD NOT BE EDITED IN LINE READ ONLY

			Yes.Enabled = False
			' The choice controls and the module endpoint are disabled, so that an edit can change
			' only the type, status and descriptions.
			No.Enabled = False
			EAModuleID.Enabled = False
			AssociatedEAModule.Enabled = False
		End If

		'IF A CALLBACK
		If Page.IsPostBack = True Then

			'Apply the current DataGrid Page Index on postbacks
			If Not IsNothing(Session("ChangeAssociationsDatagrid2PageIndex")) Then
				' The second grid is rebound only on postbacks, with its saved page index applied
				' first.
				Datagrid2.CurrentPageIndex = Session("ChangeAssociationsDatagrid2PageIndex")
			End If

			'Perform DataBind on all objects on Callbacks
			BindData2()
		End If

		If Not Page.IsPostBack Then
			' This runs last on first load, after the lists are filled and the locked record is
			' loaded, so nothing later in this pass overwrites what it restores.
			RestoreDirtyData()
		End If

' Both normal completion and any error end here, and nothing further is done.
PageError:

	End Sub

#End Region

End Class
