' Builds the purchase order associations page on each request. Contact logins are redirected away,
' the locked purchase order is copied into the current one, and the three dropdowns are filled
' once from the EasyAccess.biz component. The first grid is then bound and a saved row
' highlighted. On the first request the locked association record is loaded into the form, which
' switches to modify mode. Every request then counts line items, attachments, associations and
' approvals through BizClass.NET to style the tab labels. On postbacks the second grid is bound,
' and on the first request RestoreDirtyData runs last. All state shared with other pages passes
' through Session keys.
Imports System.Collections.Generic
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient

Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Only when Session("Tracing") is exactly "False" does any later runtime error jump to
        ' ErrorHandler, which leaves the Sub quietly; in every other case errors surface as
        ' exceptions.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Redirect Contacts
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Both contact login types are sent to the page stored in Session("ConsolePage")
            ' instead of seeing this page.
            Response.Redirect(Session("ConsolePage"))
        End If

        'Declare
        Dim myRecordset As New ADODB.Recordset
        ' Results holds a late-bound business object, created fresh for each lookup and set to
        ' Nothing after use.
        Dim Results As Object
        Dim i As Integer

        ' The locked purchase order id, when present, replaces CurrentPurchaseOrder (Remove then
        ' Add), so the header labels below show the locked order.
        If Not IsNothing(Session("RecordLockPurchaseOrderID")) Then
            Session.Remove("CurrentPurchaseOrder")
            Session.Add("CurrentPurchaseOrder", Session("RecordLockPurchaseOrderID"))
        End If

        'Sets the language
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            ' Translation runs only on the first request and only for languages other than
            ' "English".
            Call Translate()
        End If

        If Not IsNothing(Session("CurrentPurchaseOrder")) Then
            ' Captions come from the Application("Item") table under a language-prefixed key, e.g.
            ' language "French" reads the key "French Associations for Purchase Order", and the
            ' order id is appended after a space.
            Me.AssociationLabel.Text = Application("Item")(Session("Language") & " Associations for Purchase Order") & " " & Session("CurrentPurchaseOrder")
            Me.PrimaryDescriptionLabel.Text = Application("Item")(Session("Language") & " Description for Purchase Order") & " " & Session("CurrentPurchaseOrder")
        Else
            ' With no current purchase order the heading has no id, and PrimaryDescriptionLabel is
            ' left as it is.
            Me.AssociationLabel.Text = Application("Item")(Session("Language") & " PurchaseOrder Associations")
        End If

        ' Tooltips are loaded on every request, postbacks included.
        Call LoadTooltips()

        'If the dropdown list is empty
        If Me.EAModule.Items.Count < 1 Then

            'Create an empty item at position 0
            Me.EAModule.Items.Add(" ")
            ' Both module lists get a blank item at index 0 and then the same entries in the same
            ' order, so they stay index-aligned.
            Me.AssociatedEAModule.Items.Add(" ")

            'Creates the Com component
            Results = CreateObject("EasyAccess.biz")

            'Calls the 'EAGet' method from the Com to get the dropdown lists
            myRecordset = Results.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Only modules with Status 'Licensed' are listed, at most 100 rows, sorted ascending.
            If Not myRecordset.EOF Then myRecordset.MoveFirst()
            Do While Not myRecordset.EOF
                Me.EAModule.Items.Add(myRecordset.Fields("EAModule").Value)
                Me.AssociatedEAModule.Items.Add(myRecordset.Fields("EAModule").Value)
                myRecordset.MoveNext()
            Loop

            ' The recordset is closed and the component released before the next list creates its
            ' own.
            myRecordset.Close()
            Results = Nothing
        End If

        ' The query text unions each valid primary/secondary type pair with its reverse, so a pair
        ' A/B yields item text "A" with value "B" and item text "B" with value "A".
        If AssociationType.Items.Count < 1 Then

            'Create an empty item at position 0
            Me.AssociationType.Items.Add(" ")

            'Creates the Com component
            Results = CreateObject("EasyAccess.biz")

            'Calls the 'EAGet' method from the Com to get the dropdown lists
            myRecordset = Results.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'PurchaseOrder' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'PurchaseOrder' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'fills the dropdown list from the recordset
            If Not myRecordset.EOF Then myRecordset.MoveFirst()
            Do While Not myRecordset.EOF
                Me.AssociationType.Items.Add(myRecordset.Fields("C1").Value)
                ' Add(string) sets both text and value to C1, so these two lines rewrite the last
                ' added item to keep C1 as text and put the counterpart C2 in its value.
                Me.AssociationType.Items(Me.AssociationType.Items.Count - 1).Text = myRecordset.Fields("C1").Value
                Me.AssociationType.Items(Me.AssociationType.Items.Count - 1).Value = myRecordset.Fields("C2").Value
                myRecordset.MoveNext()
            Loop

            myRecordset.Close()
            Results = Nothing
        End If

        ' Like the other lists, Status gets a blank first item and is filled only when empty.
        If Me.Status.Items.Count < 1 Then

            Me.Status.Items.Add(" ")

            Results = CreateObject("EasyAccess.biz")

            ' getStatusList returns the allowed status values for the "Association" module as a
            ' recordset with a Status column.
            myRecordset = Results.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not myRecordset.EOF Then myRecordset.MoveFirst()
            Do While Not myRecordset.EOF
                Me.Status.Items.Add(myRecordset.Fields("Status").Value)
                myRecordset.MoveNext()
            Loop

            myRecordset.Close()
            Results = Nothing
        End If

        ' The saved page index must be set before BindData so the grid is bound on the same page
        ' the user last viewed.
        If Not IsNothing(Session("PurchaseOrderAssociationsPageIndex")) Then
            Me.DataGrid1.CurrentPageIndex = Session("PurchaseOrderAssociationsPageIndex")
        End If

        'Datagrid
        Call BindData()

        ' The highlight value is used as a row index within the current grid page, not a record
        ' id; it is applied only if it is below Items.Count, e.g. a stored 5 is ignored when the
        ' page has 3 rows.
        If Not IsNothing(Session("HighlightedPurchaseOrderAssociationID")) AndAlso CInt(Session("HighlightedPurchaseOrderAssociationID")) < Me.DataGrid1.Items.Count Then
            Me.DataGrid1.SelectedIndex = Session("HighlightedPurchaseOrderAssociationID")
            Me.DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            Me.DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' The locked association is loaded only on the first request, so values the user edits are
        ' not overwritten on postback.
        If Not IsNothing(Session("RecordLockPurchaseOrderAssociationID")) And Page.IsPostBack = False Then

            'Creates the Com component
            Results = CreateObject("EasyAccess.biz")

            ' The filter is built by concatenating the session id into the text, and at most one
            ' row is requested.
            myRecordset = Results.EAGet("Association", "*", "AssociationID =" & Session("RecordLockPurchaseOrderAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not myRecordset.EOF Then myRecordset.MoveFirst()
            If Not myRecordset.EOF Then

                ' The two branches map the same record onto the form in mirror image: "Primary"
                ' takes the associated id from AssociatedEAModuleID, the module from EAModule and
                ' the type from PrimaryAssociationType; the other branch takes them from
                ' EAModuleID, AssociatedEAModule and SecondaryAssociationType, and the
                ' descriptions and EAModuleID box swap likewise.
                If Session("PurchaseOrderAssociationOrder") = "Primary" Then

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("AssociatedEAModuleID").Value) Then
                        Me.AssociatedID.Text = myRecordset.Fields("AssociatedEAModuleID").Value
                    End If

                    ' FindByText returns Nothing when no item has that text; IndexOf then gives
                    ' -1, and setting SelectedIndex to -1 leaves no item selected.
                    If Not IsDBNull(myRecordset.Fields("EAModule").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        i = Me.AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(myRecordset.Fields("EAModule").Value))

                        'Show the item in the textbox
                        Me.AssociatedEAModule.SelectedIndex = i
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("PrimaryDescription").Value) Then
                        Me.AssociatedDescription.Text = myRecordset.Fields("PrimaryDescription").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("Description").Value) Then
                        Me.Description.Text = myRecordset.Fields("Description").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("SecondaryDescription").Value) Then
                        Me.PrimaryDescription.Text = myRecordset.Fields("SecondaryDescription").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("EAModuleID").Value) Then
                        Me.EAModuleID.Text = myRecordset.Fields("EAModuleID").Value
                    End If

                    ' Since one type can appear as text several times (once per counterpart),
                    ' FindByText selects the first item with that text.
                    If Not IsDBNull(myRecordset.Fields("PrimaryAssociationType").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        Me.AssociationType.SelectedIndex = Me.AssociationType.Items.IndexOf(AssociationType.Items.FindByText(myRecordset.Fields("PrimaryAssociationType").Value))
                    End If

                    If Not IsDBNull(myRecordset.Fields("Status").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        Me.Status.SelectedIndex = Me.Status.Items.IndexOf(Status.Items.FindByText(myRecordset.Fields("Status").Value))
                    End If

                    'This section checks if the item was entered as an associated item and not a primary item
                Else

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("EAModuleID").Value) Then
                        'Show the item in the textbox
                        Me.AssociatedID.Text = myRecordset.Fields("EAModuleID").Value
                    End If

                    If Not IsDBNull(myRecordset.Fields("AssociatedEAModule").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        i = Me.AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(myRecordset.Fields("AssociatedEAModule").Value))

                        'Show the item in the textbox
                        Me.AssociatedEAModule.SelectedIndex = i
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("SecondaryDescription").Value) Then
                        Me.AssociatedDescription.Text = myRecordset.Fields("SecondaryDescription").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("Description").Value) Then
                        Me.Description.Text = myRecordset.Fields("Description").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("PrimaryDescription").Value) Then
                        Me.PrimaryDescription.Text = myRecordset.Fields("PrimaryDescription").Value
                    End If

                    'Checks if the field contains a null value
                    If Not IsDBNull(myRecordset.Fields("AssociatedEAModuleID").Value) Then
                        Me.EAModuleID.Text = myRecordset.Fields("AssociatedEAModuleID").Value
                    End If

                    If Not IsDBNull(myRecordset.Fields("SecondaryAssociationType").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        Me.AssociationType.SelectedIndex = Me.AssociationType.Items.IndexOf(AssociationType.Items.FindByText(myRecordset.Fields("SecondaryAssociationType").Value))
                    End If

                    If Not IsDBNull(myRecordset.Fields("Status").Value) Then
                        'Find the position in the listbox that contains the appropriate value
                        Me.Status.SelectedIndex = Me.Status.Items.IndexOf(Status.Items.FindByText(myRecordset.Fields("Status").Value))
                    End If

                End If

            End If
            ' The recordset is closed whether or not a row was found.
            myRecordset.Close()

            Results = Nothing

            ' The association id is kept in AssociationDBID and the form is set to modify mode:
            ' the buttons get Modify and Delete captions, Yes/No are disabled, and the module id
            ' and associated module are locked.
            Me.AssociationDBID.Text = Session("RecordLockPurchaseOrderAssociationID")
            Me.AddAssociation.Text = Application("Item")(Session("Language") & " Modify Association")
            Me.DeleteAssociation.Text = Application("Item")(Session("Language") & " Delete Association")
            Me.Yes.Enabled = False
            Me.No.Enabled = False
            Me.EAModuleID.Enabled = False
            Me.AssociatedEAModule.Enabled = False
        End If

        Dim Ds As New DataSet

        ' Each count below creates BizClass.NET, which returns a DataSet, and reads at most 999
        ' rows for the locked purchase order.
        Results = CreateObject("BizClass.NET")
        Ds = Results.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With zero rows the label keeps its default look; one row gives the singular caption,
        ' e.g. "1 Line Item", and more give the plural, e.g. "3 Line Items".
        If Ds.Tables(0).Rows.Count > 0 Then
            Schedule.ForeColor = Drawing.Color.DarkBlue
            Schedule.Font.Bold = True
            If Ds.Tables(0).Rows.Count = 1 Then
                Schedule.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Line Item")
            Else
                Schedule.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Line Items")
            End If
        End If

        Results = CreateObject("BizClass.NET")
        ' Attachments are matched on EAModuleID, not on a PurchaseOrderID column as line items
        ' are.
        Ds = Results.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Ds.Tables(0).Rows.Count > 0 Then
            Whiteboard.ForeColor = Drawing.Color.DarkBlue
            Whiteboard.Font.Bold = True
            If Ds.Tables(0).Rows.Count = 1 Then
                Whiteboard.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachment")
            Else
                Whiteboard.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachments")
            End If

        End If

        Ds.Dispose()

        Results = Nothing

        Results = CreateObject("BizClass.NET")
        ' This count of associations for the order drives the Associations tab label, separate
        ' from the grid bound above.
        Ds = Results.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            If Ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Association")
            Else
                Associations.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Associations")
            End If
        End If

        Ds.Dispose()

        Results = Nothing

        Results = CreateObject("BizClass.NET")
        ' Approvals follow the same pattern; the dataset is disposed and the object released after
        ' each count.
        Ds = Results.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Ds.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Drawing.Color.DarkBlue
            Approvals.Font.Bold = True
            If Ds.Tables(0).Rows.Count = 1 Then
                Approvals.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approval")
            Else
                Approvals.Text = Ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approvals")
            End If
        End If

        Ds.Dispose()

        Results = Nothing

        ' The second grid is bound only on postbacks, after its saved page index is restored.
        If Page.IsPostBack Then

            If Not IsNothing(Session("PurchaseOrderAssociationsDatagrid2PageIndex")) Then
                Me.Datagrid2.CurrentPageIndex = Session("PurchaseOrderAssociationsDatagrid2PageIndex")
            End If

            BindData2()
        End If

        If Page.IsPostBack = False Then
            ' RestoreDirtyData runs after the locked association fields have been filled, so
            ' anything it sets is not overwritten by them.
            Call RestoreDirtyData()
        End If

        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub

ErrorHandler:
        ' The handler does no logging or cleanup; it only ends the Sub, leaving the page as far as
        ' it got.
        Exit Sub

    End Sub

End Class
