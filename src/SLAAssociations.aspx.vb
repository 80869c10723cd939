Option Strict Off
Option Explicit On 

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Data.SqlClient

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

#Region "Startup"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '*** THIS PAGE MANAGES THE ASSOCIATIONS FOR THE SELECTED SLA  ***
        ' ==============================================================================================================

        'Put user code to initialize the page here        

        '-- trace 
        If Session("Tracing") = "False" Then
            ' When the Tracing session value is "False", any runtime error below jumps to TheEnd
            ' and the rest of the load is skipped without a message. Otherwise errors surface
            ' normally.
            On Error GoTo TheEnd

        End If

        '** GET THE LOGIN TYPE AS READERS CANNOT MAKE MODIFICATIONS ***
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            'GO BACK TO THE CONSOLE
            Response.Redirect(Session("ConsolePage"))
        End If

        '** CLEAR THE ERROR MESSAGE ***
        ErrorMessage.Text = ""
        '
        '==================================================================================================================

        '** NEED TO DECLARE OBJECTS ***
        Dim o As Object
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset

        '** GET THE LABELS ***
        '*** FIRST THE TITLE ***
        If Not IsNothing(Session("RecordLockSLAID")) Then  ' (we got here via record lock rather than datagrid click)
            ' Reached through a record lock, the titles carry the locked SLA's ID.
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for SLA") & " " & Session("RecordLockSLAID")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description of SLA") & " " & Session("RecordLockSLAID")
        Else
            AssociationLabel.Text = Application.Item(Session("Language") & " SLA Associations")
        End If

        '** LOAD WHATEVER TOOLTIPS ARE NECESSARY ***
        If Page.IsPostBack = False Then
            ' Tooltips and translation are applied only on the first request.
            LoadTooltips()
        End If

        '** CHECK IF USER LANGUAGE HAS BEEN ESTABLISHED, AND IF SO TRANSLATE PAGE ***
        If (Session("Language") <> "English") And (Page.IsPostBack = False) Then Translate()

        '***  POPULATE THE Module DROP DOWN LIST WITH APPROVED MODULES  ***
        '
        If EAModule.Items.Count < 1 Then  ' (this check stops duplication of items between postbacks)

            ' The blank first entry means no module is chosen by default. The count check relies
            ' on the items surviving postbacks, so the lists are filled only once.
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")

            '*** GET THE LIST OF MODULES (only licensed modules are presented)
            o = CreateObject("EasyAccess.biz")
            rs = o.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, _
                "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' On an empty result the loop does not run and only the blank entry is offered.
            If Not (rs.EOF) Then rs.MoveFirst()

            '*** NOW POPULATED THE FORMS DROP DOWN LIST ***
            Do While Not rs.EOF
                EAModule.Items.Add(rs.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rs.Fields("EAModule").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            o = Nothing
            '
            '===========================================================================================================

        End If


        '*** GET THE ASSOCIATION TYPES - NEED TO DO THIS HERE AS NEED TO REMEMBER WHAT WAS SELECTED ***
        '*** AFTER THE POSTBACK - ONCE POPULATED THEN LEAVE ALONE AS THIS WILL OCCUR ON EVERY POSTBACK ***
        '
        If AssociationType.Items.Count < 1 Then

            ' The blank first entry leaves no type selected until the user picks one.
            AssociationType.Items.Add(" ")


            '*** GET ALL VALID ASSOCIATION TYPES ***
            o = CreateObject("EasyAccess.biz")
            ' This select text builds a union of both directions. Each valid type shows once from
            ' the primary side and once from the secondary side, with C2 as its counterpart.
            rs = o.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'SLA' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'SLA' or EAModule = 'Global')", 100, _
               "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then rs.MoveFirst()

            '*** NOW POPULATED THE FORMS DROP DOWN LIST ***
            '*** RECALL THE SECOND COLUMN WILL BE THE RETURN ASSOCIATION CODE ***
            Do While Not rs.EOF
                AssociationType.Items.Add(rs.Fields("C1").Value)
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rs.Fields("C1").Value  '***<text>
                ' The item value holds the counterpart type from the same row, not the displayed
                ' type. Lookups on this list must therefore match by text.
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rs.Fields("C2").Value  '***<value>
                rs.MoveNext()
            Loop
            rs.Close()
            o = Nothing
            '
            '===========================================================================================================

        End If


        '***  POPULATE THE STATUS DROP DOWN LIST WITH ALL VALID STATUS ITEMS  ***
        '*** ONCE POPULATED THEN LEAVE ALONE AS THIS WILL OCCUR ON EVERY POSTBACK ***
        '
        If Status.Items.Count < 1 Then  ' (this check stops duplication of items between postbacks)
            ' The blank first entry leaves the status unset until the user chooses one.
            Status.Items.Add(" ")


            '*** GET LIST OF STATUS ***
            o = CreateObject("EasyAccess.biz")
            rs = o.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then rs.MoveFirst()

            '*** NOW POPULATED THE FORMS DROP DOWN LIST ***
            Do While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            o = Nothing
            '
            '========================================================================================================

        End If


        '-- Apply the page index from the datagid (held in memory and applied from Session state).
        If Not IsNothing(Session("SLAAssociationsPageIndex")) Then
            ' The page index is restored before BindData, so the grid reopens on the page the user
            ' last viewed.
            DataGrid1.CurrentPageIndex = Session("SLAAssociationsPageIndex")
        End If

        '*** NOW BIND THE DATAGRID
        BindData()
        '
        '===========================================================================================================


        ' Remember what row was selected in the data grid and show it.
        If Not IsNothing(Session("HighlightedSLAAssociationID")) AndAlso CInt(Session("HighlightedSLAAssociationID")) < DataGrid1.Items.Count Then
            ' The stored value is used as a row position on the current grid page. The highlight
            ' colours are then applied to that row.
            DataGrid1.SelectedIndex = Session("HighlightedSLAAssociationID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        '*** GET THE RECORD TO MODIFY ***
        '*** NOTE USE STRUCTURED RETURN FROM EAGET AS IT HELPS PRESENT DATES AND CHECK FOR BLANKS
        '
        If Not IsNothing(Session("RecordLockSLAAssociationID")) And Page.IsPostBack = False Then

            '*** NOW PERFORM THE LOOKUP ON THE RECORDS FOR MODIFICATION ***
            o = CreateObject("EasyAccess.biz")
            ' This runs only on the first request, so edits the user posts back are not
            ' overwritten by the stored row. At most one row is asked for, by primary key.
            rs = o.EAGet("Association", "*", "AssociationID =" & Session("RecordLockSLAAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then rs.MoveFirst()

            '-- Populate the form if any data was found
            If Not rs.EOF Then
                ' When the SLA is the primary side, the other record's fields come from EAModule
                ' and PrimaryDescription, and the SLA's own description comes from
                ' SecondaryDescription. The Else branch reads the same pairs the other way round.
                If Session("SLAAssociationOrder") = "Primary" Then

                    'This condition used when SLA is a primary association.  Gather the associated object
                    'data, as one does when everything is present.

                    '*** BIND THE VARIABLES ***
                    If Not IsDBNull(rs.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = CStr(rs.Fields("AssociatedEAModuleID").Value)
                    ' Module lists hold the same string as text and value, so a text match is
                    ' enough. A module that is not licensed is not in the list and leaves no
                    ' selection.
                    If Not IsDBNull(rs.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs.Fields("EAModule").Value))
                    If Not IsDBNull(rs.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = CStr(rs.Fields("PrimaryDescription").Value)
                    If Not IsDBNull(rs.Fields("Description").Value) Then Description.Text = CStr(rs.Fields("Description").Value)
                    If Not IsDBNull(rs.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = CStr(rs.Fields("SecondaryDescription").Value)
                    If Not IsDBNull(rs.Fields("EAModuleID").Value) Then EAModuleID.Text = CStr(rs.Fields("EAModuleID").Value)
                    ' Matching is by text because the item values hold counterpart types.
                    ' FindByText returns Nothing when nothing matches, IndexOf then gives -1, and
                    ' no type is selected.
                    If Not IsDBNull(rs.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(rs.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs.Fields("Status").Value))

                Else

                    '*** NOW DISPLAY THE RESULTS IN TEXT BOXES ***
                    If Not IsDBNull(rs.Fields("EAModuleID").Value) Then AssociatedID.Text = CStr(rs.Fields("EAModuleID").Value)
                    If Not IsDBNull(rs.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(rs.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = CStr(rs.Fields("SecondaryDescription").Value)
                    If Not IsDBNull(rs.Fields("Description").Value) Then Description.Text = CStr(rs.Fields("Description").Value)
                    If Not IsDBNull(rs.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = CStr(rs.Fields("PrimaryDescription").Value)
                    If Not IsDBNull(rs.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = CStr(rs.Fields("AssociatedEAModuleID").Value)
                    If Not IsDBNull(rs.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(rs.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs.Fields("Status").Value))

                End If
            End If
            rs.Close()
            o = Nothing

            '*** THIS IS THE PRIMARY KEY OF THE TABLE ***
            With AssociationDBID
                ' The key is kept in a control so that later postbacks know which association to
                ' modify or delete.
                .Text = Session("RecordLockSLAAssociationID")
            End With

            With AddAssociation
                ' Captions switch to modify and delete wording. Like every label, they are looked
                ' up by the language name followed by the English phrase.
                .Text = Application.Item(Session("Language") & " Modify Association")
            End With

            With DeleteAssociation
                .Text = Application.Item(Session("Language") & " Delete Association")
            End With

            '*** DISABLE THE BUTTONS ***
            Yes.Enabled = False
            No.Enabled = False
            ' While an existing link is being modified, the linked record's module and ID are
            ' locked. Only the type, status and descriptions remain editable.
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False


        End If
        '
        '===========================================================================================================


        '*** NOW CHECK IF POSTBACK HAS OCCURRED ***
        If Page.IsPostBack = True Then
            ' Apply the page index from the datagid (held in memory and applied from Session state).
            If Not IsNothing(Session("SLAAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("SLAAssociationsDatagrid2PageIndex")
            End If

            ' The second grid is bound only on postbacks and stays unbound on the first request.
            BindData2()

        End If


        '*** RESTORE DIRTY DATA IF NECESSARY ***
        If Page.IsPostBack = False Then
            ' This runs last on the first request, so anything it sets replaces values filled in
            ' above, including those from the locked record.
            RestoreDirtyData()
        End If
        '
        '===========================================================================================================

TheEnd:

    End Sub

#End Region

End Class
