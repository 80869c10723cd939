' Page_Load for a page that lists and edits associations of the software record held in
' Session("CurrentSoftware"). It sends contact logins back to their console page, sets header
' labels, and fills the module, association-type and status drop-downs from the "EasyAccess.biz"
' object. It then binds the main grid and restores its page and highlighted row from session. On
' first load only, if Session("RecordLockSoftwareAssociationID") is set, it copies that
' association into the edit fields and switches the form to modify mode. Session values carry this
' state between requests.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error handler is installed only when tracing is the string "False"; otherwise any
        ' error goes up to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'if user comes in from a console set, redirect back
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
            ' Stops the rest of the load from running for contact logins.
            Exit Sub
        End If

        ErrorMessage.Text = ""


        Dim objBiz As Object
        ' This empty recordset is replaced by each EAGet or getStatusList result before it is
        ' read.
        Dim rs = New ADODB.Recordset

        If Not IsNothing(Session("CurrentSoftware")) Then
            AssociationLabel.Text = Application(Session("Language") & " Associations for Software") & " " & Session("CurrentSoftware")
            PrimaryDescriptionLabel.Text = Application(Session("Language") & " Description of Software") & " " & Session("CurrentSoftware")
        Else
            AssociationLabel.Text = Application(Session("Language") & " Software Associations")
        End If

        If Not Page.IsPostBack Then
            LoadTooltips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' Each list is filled only while it is empty, so a postback whose view state has restored
        ' the items runs no query.
        If EAModule.Items.Count < 1 Then
            'populate EAModule drop down box
            EAModule.Items.Add(" ")
            ' Both module lists start with a blank entry, so index 0 means nothing is chosen.
            AssociatedEAModule.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' Asks for up to 100 modules whose status is 'Licensed', sorted ascending.
            rs = objBiz.EAGet("EAModule",
            "EAModule",
            "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' MoveFirst is skipped on an empty result, and the loop below then adds nothing.
            If Not rs.EOF Then rs.MoveFirst()
            Do Until rs.EOF
                EAModule.Items.Add(rs("EAModule").value)
                AssociatedEAModule.Items.Add(rs("EAModule").value)
                rs.MoveNext()
            Loop
            rs.close()
            objBiz = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            'populate AssociationType drop down box
            AssociationType.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' The field string holds a UNION, so each valid pair comes back both ways. A row with
            ' primary A and secondary B gives an item with text A and value B, and another with
            ' text B and value A. The selected value is then the type for the other side.
            rs = objBiz.EAGet("AssociationType", _
            "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Software' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2",
            "Status = 'Valid' and (EAModule = 'Software' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then rs.MoveFirst()
            Do Until rs.EOF
                AssociationType.Items.Add(rs("C1").value)
                ' Text and Value are set after Add, so C1 is shown and C2 is the value.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rs("C1").value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rs("C2").value
                rs.MoveNext()
            Loop
            rs.close()
            objBiz = Nothing
        End If

        If Status.Items.Count < 1 Then
            'populate Status drop down box
            Status.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.getStatusList( _
            "Association", _
            Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then rs.MoveFirst()
            Do Until rs.EOF
                Status.Items.Add(rs("Status").value)
                rs.MoveNext()
            Loop
            rs.close()
            objBiz = Nothing
        End If


        ' The page index is restored before BindData, so binding shows the page the user last
        ' viewed.
        If Not IsNothing(Session("SoftwareAssociationsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("SoftwareAssociationsPageIndex")
        End If

        BindData()

        ' The saved index is a row number on the current page, so it is used only if it is below
        ' the row count after binding.
        If Not IsNothing(Session("HighlightedSoftwareAssociationID")) AndAlso CInt(Session("HighlightedSoftwareAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedSoftwareAssociationID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' Runs only on first load, so values the user edits are not overwritten on postback.
        If Not IsNothing(Session("RecordLockSoftwareAssociationID")) And Not Page.IsPostBack Then
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EAGet("Association", _
              "*", _
              "AssociationID =" & Session("RecordLockSoftwareAssociationID"), _
              1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then rs.MoveFirst()
            If Not rs.EOF Then
                ' The order value says which side of the association the current software is on.
                ' The columns are read mirrored, and the type comes from the primary or the
                ' secondary column to match.
                If Session("SoftwareAssociationOrder") = "Primary" Then
                    If Not IsDBNull(rs("AssociatedEAModuleID").Value) Then AssociatedID.Text = rs("AssociatedEAModuleID").Value
                    ' FindByText gives Nothing when no item matches; IndexOf then gives -1, which
                    ' leaves nothing selected.
                    If Not IsDBNull(rs("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs("EAModule").Value))
                    If Not IsDBNull(rs("PrimaryDescription").Value) Then AssociatedDescription.Text = rs("PrimaryDescription").Value
                    If Not IsDBNull(rs("Description").Value) Then Description.Text = rs("Description").Value
                    If Not IsDBNull(rs("SecondaryDescription").Value) Then PrimaryDescription.Text = rs("SecondaryDescription").Value
                    If Not IsDBNull(rs("EAModuleID").Value) Then EAModuleID.Text = rs("EAModuleID").Value
                    If Not IsDBNull(rs("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs("PrimaryAssociationType").Value))
                    If Not IsDBNull(rs("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs("Status").Value))
                Else
                    If Not IsDBNull(rs("EAModuleID").Value) Then AssociatedID.Text = rs("EAModuleID").Value
                    If Not IsDBNull(rs("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs("AssociatedEAModule").Value))
                    If Not IsDBNull(rs("SecondaryDescription").Value) Then AssociatedDescription.Text = rs("SecondaryDescription").Value
                    If Not IsDBNull(rs("Description").Value) Then Description.Text = rs("Description").Value
                    If Not IsDBNull(rs("PrimaryDescription").Value) Then PrimaryDescription.Text = rs("PrimaryDescription").Value
                    If Not IsDBNull(rs("AssociatedEAModuleID").Value) Then EAModuleID.Text = rs("AssociatedEAModuleID").Value
                    If Not IsDBNull(rs("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rs("SecondaryAssociationType").Value))
                    If Not IsDBNull(rs("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rs("Status").Value))
                End If

            End If
            rs.Close()
            objBiz = Nothing
            ' The hidden ID and the button labels turn the form into modify and delete mode for
            ' the locked record.
            AssociationDBID.Text = Session("RecordLockSoftwareAssociationID")
            AddAssociation.Text = Application(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            ' The module fields are disabled, so an edit cannot change which records are linked.
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        ' The second grid is bound only on postbacks, with its own saved page index.
        If Page.IsPostBack Then
            If Not IsNothing(Session("SoftwareAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("SoftwareAssociationsDatagrid2PageIndex")
            End If
            BindData2()
        End If

        If Not Page.IsPostBack Then
            ' Runs last on first load, after the locked record has been copied into the fields, so
            ' any value it sets takes precedence.
            RestoreDirtyData()
        End If


        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
ErrorHandler:
        ' On an error the handler traces an empty message and the rest of the load is skipped.
        Biz.Utils.trace("")
    End Sub

End Class
