' Page_Load prepares the requisition-associations page on every request, using Session keys as the
' shared state between this page and the pages that set them. It points CurrentRequisition at the
' locked requisition, sets translated headings, and fills the module, association-type and status
' dropdowns while they are still empty. It then binds the association grid and re-highlights a
' remembered row. On the first request only, it loads a locked association into the edit fields.
' Finally it counts the requisition's worklogs, attachments, approvals, purchase orders and
' associations to label the related links, and any trapped error is shown through a script message
' box.
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Web.UI.WebControls

Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        Dim Temp As Object
        Dim Counter As Integer
        Dim rsTemp As New ADODB.Recordset
        Dim ds As DataSet

        ' The locked requisition ID replaces CurrentRequisition, so the headings below name the
        ' record being worked on.
        If Not IsNothing(Session("RecordLockRequisitionID")) Then
            Session.Remove("CurrentRequisition")
            Session.Add("CurrentRequisition", Session("RecordLockRequisitionID"))
        End If
        If Not IsNothing(Session("CurrentRequisition")) Then
            ' Captions come from Application keyed by language plus an English phrase, so with
            ' Language "English" the key is "English Associations for Requisition", and the
            ' requisition ID is appended to the text.
            AssociationLabel.Text = Application(Session("Language") & " Associations for Requisition") & Session("CurrentRequisition")
            PrimaryDescriptionLabel.Text = Application(Session("Language") & " Description for Requisition") & Session("CurrentRequisition")
        Else
            AssociationLabel.Text = Application(Session("Language") & " Requisition Associations")
        End If

        LoadTooltips()

        ' Translation runs only for non-English users and only on the first request; postbacks
        ' skip it.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()

        ' Each dropdown is filled only while it has no items, so a list that already holds items
        ' is never filled twice. The leading blank item gives a no-selection entry at index 0.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            Temp = CreateObject("EasyAccess.biz")
            ' The filter keeps only licensed modules, and the same names feed both module
            ' dropdowns so their indexes line up.
            rsTemp = Temp.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is guarded so an empty result goes straight past the loop to Close.
            If Not rsTemp.EOF Then rsTemp.MoveFirst()
            Do While Not rsTemp.EOF
                EAModule.Items.Add(rsTemp.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rsTemp.Fields("EAModule").Value)
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            Temp = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")
            Temp = CreateObject("EasyAccess.biz")
            ' The column string carries a UNION, so each type pair is listed both ways. A row with
            ' Primary "Parent" and Secondary "Child" yields item text "Parent" with value "Child",
            ' and item text "Child" with value "Parent".
            rsTemp = Temp.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Requisition' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Requisition' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsTemp.EOF Then rsTemp.MoveFirst()
            Do While Not rsTemp.EOF
                AssociationType.Items.Add(rsTemp.Fields("C1").Value)
                ' Add with a string sets both text and value to C1, so these two lines put C1 back
                ' as the text and overwrite the value with the counterpart type C2.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rsTemp.Fields("C1").Value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rsTemp.Fields("C2").Value
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            Temp = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Temp = CreateObject("EasyAccess.biz")
            ' Statuses come from getStatusList for "Association" rather than a direct table query.
            rsTemp = Temp.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsTemp.EOF Then rsTemp.MoveFirst()
            Do While Not rsTemp.EOF
                Status.Items.Add(rsTemp.Fields("Status").Value)
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
            Temp = Nothing
        End If

        ' The saved page index is applied before BindData so that binding renders the page the
        ' user was last on.
        If Not IsNothing(Session("RequisitionAssociationsPageIndex")) Then DataGrid1.CurrentPageIndex = Session("RequisitionAssociationsPageIndex")

        BindData()

        ' The stored highlight is a row index within the current page and is checked against
        ' Items.Count first. For example, a stored 5 on a page with 3 rows is skipped, because
        ' SelectedItem would otherwise be Nothing.
        If Not IsNothing(Session("HighlightedRequisitionAssociationID")) AndAlso CInt(Session("HighlightedRequisitionAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedRequisitionAssociationID")
            DataGrid1.SelectedItem.BackColor = Gray
            DataGrid1.SelectedItem.ForeColor = White
        End If

        ' Loading runs only on the first request, so values the user has typed are not overwritten
        ' on postback.
        If Not IsNothing(Session("RecordLockRequisitionAssociationID")) And Not Page.IsPostBack Then
            Temp = CreateObject("EasyAccess.biz")
            ' Val turns the session value into a number, and non-numeric text becomes 0.
            rsTemp = Temp.EAGet("Association", "*", "AssociationID =" & Val(Session("RecordLockRequisitionAssociationID")), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsTemp.EOF Then rsTemp.MoveFirst()
            If Not rsTemp.EOF Then
                ' RequisitionAssociationOrder decides which side of the stored association fills
                ' which control. The Else branch reads the mirrored columns: module ID with
                ' associated module ID, primary with secondary description, and primary with
                ' secondary type.
                If Session("RequisitionAssociationOrder") = "Primary" Then
                    If Not IsDBNull(rsTemp.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = rsTemp.Fields("AssociatedEAModuleID").Value
                    ' When the text is not in the list, FindByText returns Nothing, IndexOf gives
                    ' -1, and the selection is cleared.
                    If Not IsDBNull(rsTemp.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rsTemp.Fields("EAModule").Value))
                    If Not IsDBNull(rsTemp.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = rsTemp.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rsTemp.Fields("Description").Value) Then Description.Text = rsTemp.Fields("Description").Value
                    If Not IsDBNull(rsTemp.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = rsTemp.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rsTemp.Fields("EAModuleID").Value) Then EAModuleID.Text = rsTemp.Fields("EAModuleID").Value
                    If Not IsDBNull(rsTemp.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rsTemp.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(rsTemp.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rsTemp.Fields("Status").Value))
                Else
                    If Not IsDBNull(rsTemp.Fields("EAModuleID").Value) Then AssociatedID.Text = rsTemp.Fields("EAModuleID").Value
                    If Not IsDBNull(rsTemp.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rsTemp.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(rsTemp.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = rsTemp.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rsTemp.Fields("Description").Value) Then Description.Text = rsTemp.Fields("Description").Value
                    If Not IsDBNull(rsTemp.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = rsTemp.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rsTemp.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = rsTemp.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(rsTemp.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rsTemp.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(rsTemp.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rsTemp.Fields("Status").Value))
                End If
            End If
            rsTemp.Close()
            Temp = Nothing
            ' Keeping the association ID and relabelling the buttons to Modify and Delete switches
            ' the form into edit mode. The Yes/No buttons and both module-side controls are
            ' disabled so the association's ends cannot be changed.
            AssociationDBID.Text = Session("RecordLockRequisitionAssociationID")
            AddAssociation.Text = Application(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        ' Each block below queries one related table for the locked requisition and changes its
        ' link label only when at least one row comes back; with zero rows the label keeps its
        ' markup text and styling.
        ds = New DataSet

        'Get worklogs for this Requisition
        Temp = CreateObject("BizClass.NET")
        ds = Temp.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Val(Session("RecordLockRequisitionID")), 999, "RequisitionID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Counter holds the worklog row count.
        Counter = ds.Tables(0).Rows.Count
        If ds.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            ' Exactly one row uses the singular caption, and any other positive count uses the
            ' plural, so 3 rows give "3 " followed by the "Worklogs" caption.
            If ds.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")
            Else
                Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")
            End If
        End If
        ds.Dispose()
        Temp = Nothing

        'Get attachments for this Requisition
        Temp = CreateObject("BizClass.NET")
        ' Attachments are matched on module name "Requisition" plus the requisition ID.
        ds = Temp.EAGet("Attachments", "EAModuleID", "EAModule = 'Requisition' and EAModuleID = " & Val(Session("RecordLockRequisitionID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Attach.ForeColor = Color.DarkBlue
            Attach.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Attach.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
            Else
                Attach.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        Temp = Nothing

        'Get approvals for this Requisition
        Temp = CreateObject("BizClass.NET")
        ' Approvals use the same module-name and ID match as attachments.
        ds = Temp.EAGet("Approval", "ApprovalID", "EAModule = 'Requisition' and EAModuleID = " & Val(Session("RecordLockRequisitionID")), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Resolution.ForeColor = Color.DarkBlue
            Resolution.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Resolution.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
            Else
                Resolution.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        Temp = Nothing

        'Get purchase orders for this Requisition
        Temp = CreateObject("BizClass.NET")
        ' Purchase orders are matched on RequisitionID as well as the module name, and the result
        ' sets the ImpactedAreas label.
        ds = Temp.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule = 'Requisition' and RequisitionID = " & Val(Session("RecordLockRequisitionID")), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " P.O.")
            Else
                ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " P.O.'s")
            End If
        End If
        ds.Dispose()
        Temp = Nothing

        'Get associations for this Requisition
        Temp = CreateObject("BizClass.NET")
        ' An association counts whether the requisition is its primary end or its associated end,
        ' so both column pairs are tested with OR.
        ds = Temp.EAGet("Association", "AssociationID", "(EAModule = 'Requisition' and EAModuleID = " & Val(Session("RecordLockRequisitionID")) & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & Val(Session("RecordLockRequisitionID")) & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
            Else
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        Temp = Nothing

        ' The second grid is restored to its saved page and bound only on postbacks.
        If Page.IsPostBack Then
            If Not IsNothing(Session("RequisitionAssociationsDatagrid2PageIndex")) Then Datagrid2.CurrentPageIndex = Session("RequisitionAssociationsDatagrid2PageIndex")
            BindData2()
        End If

        ' Unsaved form values are put back only on the first request, after the edit fields above
        ' have been filled.
        If Not Page.IsPostBack Then RestoreDirtyData()

' Normal execution also falls through to this label, so the Err.Number test is what tells an error
' apart from a clean finish.
PROC_ERR:
        ' Double quotes in the error text become apostrophes and CR/LF become spaces, so the
        ' message stays one valid single-line VBScript string literal inside the emitted MsgBox
        ' call.
        If Err.Number <> 0 Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
