' Loads the component-associations page: contact logins are sent back to their console, the
' headings come from translated strings kept in Application, and the empty module,
' association-type and status dropdowns are filled from the EasyAccess.biz object. The grids are
' then bound and the highlighted row is restored. If a record lock is held on first load, the edit
' fields are filled from the locked association and its endpoint controls are disabled. Session
' values carry the page indexes, the highlighted row, the lock IDs and the association order
' between requests. The lists must be filled before any value is selected in them by its text.
Option Strict Off
Option Explicit On
Imports System.Web.Mail
Imports System.Web.UI

Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    '***************************************************************************
    ' Function Name : Page_Load
    '
    ' Description : ComponentAssociations Page Load event, Populates controls on the page
    '               with data from the database.
    '
    ' Parameters : Sender as object, e as EventArgs
    '
    ' Returns : None
    '
    ' Modification Information
    ' ========================
    ' 8/10/2005 - Page created
    '
    '***************************************************************************
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The error handler is installed only when Tracing is exactly "False"; for any other
        ' value, errors propagate out of the event.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' Response.Redirect ends the request by aborting the thread, which is why the handler
        ' below ignores ThreadAbortException.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

        ErrorMessage.Text = ""
        Dim objAssMgr As Object
        Dim rs As New ADODB.Recordset

        'Put user code to initialize the page here
        If Not IsNothing(Session("RecordLockComponentID")) Then
            ' Removing the key before adding it leaves the key holding only the locked component
            ' ID.
            Session.Remove("CurrentComponentAssociation")
            Session.Add("CurrentComponentAssociation", Session("RecordLockComponentID"))
        End If

        'Add Section Title to Page not on side        
        If Not IsNothing(Session("CurrentComponent")) Then
            ' Application keys are the language followed by a phrase, for example "English
            ' Associations for Component". The primary description label is set only when a
            ' current component exists.
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Component") & " " & Session("CurrentComponent")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Component") & " " & Session("CurrentComponent")
        Else
            AssociationLabel.Text = Application.Item(Session("Language") & " Component Associations")
        End If

        If Not Page.IsPostBack Then
            LoadTooltips()
        End If
        ' Translation runs once, on first load, and only for languages other than English.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()

        ' Each list is queried only while it is empty, so a control that already holds items skips
        ' its query.
        If (EAModule.Items.Count < 1) Then

            ' A blank first entry lets a selected index of 0 stand for no choice. Both module
            ' lists are filled from the same recordset.
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            objAssMgr = CreateObject("EasyAccess.biz")
            rs = objAssMgr.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty recordset skips the loop, leaving only the blank entry.
            If Not (rs.EOF) Then rs.MoveFirst()
            Do Until rs.EOF
                EAModule.Items.Add(rs.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rs.Fields("EAModule").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            objAssMgr = Nothing
        End If

        If (AssociationType.Items.Count < 1) Then

            AssociationType.Items.Add(" ")
            objAssMgr = CreateObject("EasyAccess.biz")
            ' The field list carries a union, so each valid type pair can be returned in both
            ' directions, with C1 as the shown text and C2 as its counterpart.
            rs = objAssMgr.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Component' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Component' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then rs.MoveFirst()
            Do Until rs.EOF
                AssociationType.Items.Add(rs.Fields("C1").Value)
                ' Items.Add sets both text and value to C1; these lines then set the value to C2.
                ' For a pair Parent/Child this gives an item with text Parent and value Child, and
                ' another with text Child and value Parent.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rs.Fields("C1").Value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rs.Fields("C2").Value
                rs.MoveNext()
            Loop
            rs.Close()
            objAssMgr = Nothing
        End If

        If (Status.Items.Count < 1) Then

            Status.Items.Add(" ")
            objAssMgr = CreateObject("EasyAccess.biz")
            rs = objAssMgr.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not (rs.EOF) Then rs.MoveFirst()
            Do Until rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            objAssMgr = Nothing
        End If

        If Not IsNothing(Session("ComponentAssociationsPageIndex")) Then
            ' The stored page index is applied before BindData, so the bound page matches what the
            ' user last viewed.
            DataGrid1.CurrentPageIndex = Session("ComponentAssociationsPageIndex")
        End If

        BindData()

        ' The stored row index is checked against the rows on the bound page. For example, a
        ' stored 5 with only 3 rows changes nothing.
        If Not IsNothing(Session("HighlightedComponentAssociationID")) AndAlso CInt(Session("HighlightedComponentAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedComponentAssociationID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        'If the form has lost its record lock then restore the controls to an uneditable state 
        If Not IsNothing(Session("RecordLockComponentAssociationID")) And Not Page.IsPostBack Then
            objAssMgr = CreateObject("EasyAccess.biz")
            ' The locked ID is converted with CLng and appended to the filter, and one row is
            ' requested.
            rs = objAssMgr.EAGet("Association", "*", "AssociationID =" & CLng(Session("RecordLockComponentAssociationID")), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then rs.MoveFirst()
            If Not (rs.EOF) Then
                ' Both branches read the same row from opposite sides, swapping the ID, module,
                ' description and association-type columns according to whether the component is
                ' primary or secondary.
                If Session("ComponentAssociationOrder") = "Primary" Then
                    If Not IsDBNull(rs.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = rs.Fields("AssociatedEAModuleID").Value 'Primary is a component
                    ' FindByText returns Nothing when the text is absent, so IndexOf gives -1 and
                    ' the selection is cleared.
                    If Not IsDBNull(rs.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs.Fields("EAModule").Value)) 'Primary will always be a component
                    If Not IsDBNull(rs.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = rs.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rs.Fields("Description").Value) Then Description.Text = rs.Fields("Description").Value
                    If Not IsDBNull(rs.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = rs.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rs.Fields("EAModuleID").Value) Then EAModuleID.Text = rs.Fields("EAModuleID").Value
                    If Not IsDBNull(rs.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(rs.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs.Fields("Status").Value))
                Else
                    If Not IsDBNull(rs.Fields("EAModuleID").Value) Then AssociatedID.Text = rs.Fields("EAModuleID").Value
                    If Not IsDBNull(rs.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(rs.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = rs.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rs.Fields("Description").Value) Then Description.Text = rs.Fields("Description").Value
                    If Not IsDBNull(rs.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = rs.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rs.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = rs.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(rs.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(rs.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs.Fields("Status").Value))
                End If
            End If
            rs.Close()
            objAssMgr = Nothing
            ' The lock ID is kept in AssociationDBID, and the buttons switch to modify and delete
            ' wording. The endpoint controls are disabled, so the association's ends cannot change
            ' while it is edited.
            AssociationDBID.Text = Session("RecordLockComponentAssociationID")
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        ' The second grid is bound only on postbacks, using its own stored page index.
        If Page.IsPostBack Then
            If Not IsNothing(Session("ComponentAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("ComponentAssociationsDatagrid2PageIndex")
            End If
            BindData2()
        End If

        If Not Page.IsPostBack Then
            ' Restoring unsaved input runs last on first load, after any locked record has filled
            ' the fields.
            RestoreDirtyData()
        End If
        Exit Sub

Err_Handler:
        ' Only an error jump ends here; the message is shown and any open recordset is closed.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Err.Description
        ' The recordset is closed only when it is still open, because ADO raises an error when
        ' Close is called on a closed recordset.
        If Not IsNothing(rs) AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        Exit Sub 'avoid bad data when an error occurs

    End Sub


End Class
