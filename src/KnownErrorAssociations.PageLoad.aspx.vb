Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System
Imports ADODB
Imports System.Drawing

Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    'The page load sub is responsible for loading the combo boxes
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim r As ADODB.Recordset
        Dim obj

        'Check Web.Config to see if tracing is on
        If Session("Tracing") = "False" Then
            ' Error trapping is on only when tracing is off. Any error then jumps to ErrorHandler
            ' and ends the sub, skipping every later step. With tracing on, errors propagate.
            On Error GoTo ErrorHandler
        End If

        ' Contact logins never see this page. The redirect is checked before any control is
        ' filled.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        'if the language is not set use default
        If Not IsNothing(Session("LCID")) Then If Session("LCID") <> 0 Then Session.LCID = Session("LCID")

        ' The literal keeps its text across postbacks, so an old message is cleared on every
        ' request.
        ErrorMessage.Text = ""

        r = New ADODB.Recordset

        'Get the record locking variables for deleting rows from the tables
        If Not IsNothing(Session("RecordLockKnownErrorID")) Then
            ' A record lock on a known error replaces whatever known error was current.
            Session.Remove("CurrentKnownError")
            Session.Add("CurrentKnownError", Session("RecordLockKnownErrorID"))
        End If

        'If there are no current record locks clear the buttons below
        If Not IsNothing(Session("CurrentKnownError")) Then
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Known Error") & " " & Session("CurrentKnownError")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Known Error") & " " & Session("CurrentKnownError")
        Else
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Known Error")
        End If

        'We only load these things when the page first loads - not after every postback
        If Not Page.IsPostBack = True Then
            ' Tooltips are set once and carried through view state. Translate, below, runs on
            ' every request.
            LoadTooltips()
        End If

        If Session("Language") <> "English" Then
            Translate()
        End If

        'Get EA Module to fill comboxes on the page

        'EAModule combo box
        If EAModule.Items.Count < 1 Then 'Only add one blank line to the combo box
            ' Both module lists get the same licensed modules, capped at 100 rows.
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            r = obj.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not r.EOF Then r.MoveFirst()
            Do While Not r.EOF
                EAModule.Items.Add(r.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(r.Fields("EAModule").Value)
                r.MoveNext()
            Loop
            r.Close()
            obj = Nothing
        End If

        'Association Type combo box
        If AssociationType.Items.Count < 1 Then 'Only add one blank line to the combo box
            AssociationType.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            ' The select list carries a UNION, so each valid type pair is listed in both
            ' directions. The filter argument repeats the first half's condition for the second
            ' half. A pair with primary "A" and secondary "B" yields one row with C1 "A", C2 "B"
            ' and another with C1 "B", C2 "A".
            r = obj.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'KnownError' or EAModule = 'Global') union Select " & _
                "SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'KnownError' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not r.EOF Then r.MoveFirst()
            Do While Not r.EOF
                AssociationType.Items.Add(r.Fields("C1").Value)
                ' Each item shows one side of the pair as its text and keeps the opposite side as
                ' its value, which the user never sees.
                AssociationType.Items.Item(AssociationType.Items.Count - 1).Text = r.Fields("C1").Value      'Can hide any value this way
                AssociationType.Items.Item(AssociationType.Items.Count - 1).Value = r.Fields("C2").Value
                r.MoveNext()
            Loop
            r.Close()
            obj = Nothing
        End If

        'Status combo box
        If Status.Items.Count < 1 Then 'Only add one blank line to the combo box
            Status.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            r = obj.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not r.EOF Then r.MoveFirst()
            Do While Not r.EOF
                Status.Items.Add(r.Fields("Status").Value)
                r.MoveNext()
            Loop
            r.Close()
            obj = Nothing
        End If

        'If the page reloaded because of a highlight or a sort then get the right page to show
        If Not IsNothing(Session("KnownErrorAssociationsPageIndex")) Then
            ' The page index is restored before BindData so the grid binds the page the user was
            ' on.
            DataGrid1.CurrentPageIndex = Session("KnownErrorAssociationsPageIndex")
        End If

        'blank out and load the datagrid
        BindData()

        'If somehow we have a highlighted row set it here
        If Not IsNothing(Session("HighlightedKnownErrorAssociationID")) AndAlso CInt(Session("HighlightedKnownErrorAssociationID")) < DataGrid1.Items.Count Then
            ' The stored value is a row position within the current grid page. It is applied after
            ' BindData, since SelectedItem exists only once rows are bound.
            DataGrid1.SelectedIndex = Session("HighlightedKnownErrorAssociationID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        'If there is a record lock going on and we are returning from a different page on the same system
        'load the associated data
        If Not IsNothing(Session("RecordLockKnownErrorAssociationID")) And Me.Page.IsPostBack = False Then
            obj = CreateObject("EasyAccess.biz")
            r = obj.EAGet("Association", "*", "AssociationID =" & Session("RecordLockKnownErrorAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not r.EOF Then r.MoveFirst()
            If Not r.EOF Then

                'Load Primary stuff for the editing 
                If Session("KnownErrorAssociationOrder") = "Primary" Then
                    ' Null fields leave the control as it was.
                    If Not IsDBNull(r.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = r.Fields("AssociatedEAModuleID").Value
                    ' FindByText gives Nothing when the text is absent, so IndexOf gives -1 and
                    ' the selection is cleared rather than an error raised.
                    If Not IsDBNull(r.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(r.Fields("EAModule").Value))
                    If Not IsDBNull(r.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = r.Fields("PrimaryDescription").Value
                    If Not IsDBNull(r.Fields("Description").Value) Then Description.Text = r.Fields("Description").Value
                    If Not IsDBNull(r.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = r.Fields("SecondaryDescription").Value
                    If Not IsDBNull(r.Fields("EAModuleID").Value) Then EAModuleID.Text = r.Fields("EAModuleID").Value
                    If Not IsDBNull(r.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(r.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(r.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(r.Fields("Status").Value))
                Else 'Load Secondary stuff for the editing
                    If Not IsDBNull(r.Fields("EAModuleID").Value) Then AssociatedID.Text = r.Fields("EAModuleID").Value
                    If Not IsDBNull(r.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(r.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(r.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = r.Fields("SecondaryDescription").Value
                    If Not IsDBNull(r.Fields("Description").Value) Then Description.Text = r.Fields("Description").Value
                    If Not IsDBNull(r.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = r.Fields("PrimaryDescription").Value
                    If Not IsDBNull(r.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = r.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(r.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(r.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(r.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(r.Fields("Status").Value))

                End If
            End If

            r.Close()
            obj = Nothing

            'Set the hidden tables that contain the primary and secondary records and add base them off of the RecordLockType Session Var
            AssociationDBID.Text = Session("RecordLockKnownErrorAssociationID")

            ' These lines switch the page into modify mode for the loaded link. Locking the module
            ' and ID keeps the link's endpoints fixed while editing.
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association") 'Set button text (change mode)
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association") 'Set button text (Delete mode)
            Yes.Enabled = False 'Dont allow the yes and no buttons to be clicked
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        'If the page reloaded because of a highlight or a sort then get the right page to show
        If Page.IsPostBack Then
            ' The second grid is bound only on postback, with its own saved page index.
            If Not IsNothing(Session("KnownErrorAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("KnownErrorAssociationsDatagrid2PageIndex")
            End If
            BindData2()
        End If

        ' RestoreDirtyData runs only on first load, after the lists and grids are filled.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


End Class
