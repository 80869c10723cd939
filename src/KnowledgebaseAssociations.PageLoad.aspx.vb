' Prepares the knowledge-base associations page on every load. It clears the error label, loads
' tooltips and translations, picks the current knowledge base from session, fills the module,
' association-type and status dropdowns from a COM business object, and binds the grids. On a
' first load with a locked association ID in session, it copies that association row into the edit
' fields and switches the page to modify mode. The dropdowns must be filled before that copy,
' because it selects their items by text. Session values carry grid page indexes, the highlighted
' row and lock state between requests.
Imports System
Imports System.Web
Imports ADODB

Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

#Region "Page Load"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Err_ is the last line of the sub, so with trapping on, any error skips every step after
        ' it and is shown in a message box.
        If Session("Tracing") = "False" Then 'if tracing is off, enable error trapping
            ' The test is an exact match on "False", so when Tracing is unset or holds any other
            ' value, trapping stays off and errors propagate out of the page.
            On Error GoTo Err_
        End If

        ' Cleared on every request so that a message from an earlier postback does not stay on
        ' screen.
        ErrorMessage.Text = ""

        If Not Page.IsPostBack Then
            LoadTooltips()
        End If

        If Session("Language") <> "English" Then
            'translation method
            Translate()
        End If

        Dim objDBCalls As Object
        Dim rsKnowledgeBaseAssociation As New ADODB.Recordset

        ' A locked knowledge-base ID replaces the current one, so the labels below and later code
        ' read the locked record's ID.
        If Not IsNothing(Session("RecordLockKBID")) Then
            'get value from record lock
            Session.Remove("CurrentKnowledgeBase")
            Session.Add("CurrentKnowledgeBase", Session("RecordLockKBID"))
        End If

        If Not IsNothing(Session("CurrentKnowledgeBase")) Then

            ' Label text is looked up in Application state under the language name plus a phrase.
            ' For example, Language "English" reads the key "English Associations for
            ' KnowledgeBase", and the knowledge-base ID is then appended after a space.
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for KnowledgeBase") & " " & Session("CurrentKnowledgeBase")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for KnowledgeBase") & " " & Session("CurrentKnowledgeBase")

        Else

            ' Without a current knowledge base, PrimaryDescriptionLabel is left as it was.
            AssociationLabel.Text = Application.Item(Session("Language") & " KnowledgeBase Associations")

        End If

        ' Only the emptiness of EAModule is tested. AssociatedEAModule is filled in the same pass,
        ' so both lists get the same blank first entry and the same licensed modules in ascending
        ' order.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")

            'get a list of associated EAModules for the dropdownlists
            objDBCalls = CreateObject("EasyAccess.biz")

            rsKnowledgeBaseAssociation = objDBCalls.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The guard keeps MoveFirst from being called on an empty recordset, which leaves both
            ' lists holding just the blank entry.
            If Not rsKnowledgeBaseAssociation.EOF Then rsKnowledgeBaseAssociation.MoveFirst()

            While Not rsKnowledgeBaseAssociation.EOF
                EAModule.Items.Add(rsKnowledgeBaseAssociation.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rsKnowledgeBaseAssociation.Fields("EAModule").Value)
                rsKnowledgeBaseAssociation.MoveNext()
            End While
            rsKnowledgeBaseAssociation.Close()

            objDBCalls = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")

            'get a list of the types of associations you can have for the dropdown list
            objDBCalls = CreateObject("EasyAccess.biz")

            ' The column argument carries a UNION whose second select swaps the two columns, so
            ' each valid type pair is listed both ways. A row with primary "Parent" and secondary
            ' "Child" yields one item with text Parent and value Child, and another with text
            ' Child and value Parent.
            rsKnowledgeBaseAssociation = objDBCalls.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'KnowledgeBase' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'KnowledgeBase' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsKnowledgeBaseAssociation.EOF Then rsKnowledgeBaseAssociation.MoveFirst()

            While Not rsKnowledgeBaseAssociation.EOF
                AssociationType.Items.Add(rsKnowledgeBaseAssociation.Fields("C1").Value)
                ' Items.Add with a string sets both the text and the value to C1, so the next two
                ' lines keep the text and replace the value with the paired type C2.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rsKnowledgeBaseAssociation.Fields("C1").Value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rsKnowledgeBaseAssociation.Fields("C2").Value
                rsKnowledgeBaseAssociation.MoveNext()
            End While
            rsKnowledgeBaseAssociation.Close()

            objDBCalls = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")

            'get a list of statuses for the association
            objDBCalls = CreateObject("EasyAccess.biz")

            ' The statuses come from a separate list call rather than EAGet, under the
            ' "Association" category.
            rsKnowledgeBaseAssociation = objDBCalls.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsKnowledgeBaseAssociation.EOF Then rsKnowledgeBaseAssociation.MoveFirst()

            While Not rsKnowledgeBaseAssociation.EOF
                Status.Items.Add(rsKnowledgeBaseAssociation.Fields("Status").Value)
                rsKnowledgeBaseAssociation.MoveNext()
            End While
            rsKnowledgeBaseAssociation.Close()

            objDBCalls = Nothing
        End If

        ' The saved page index must be applied before BindData so that the grid binds the page the
        ' user last viewed.
        If Not IsNothing(Session("KnowledgeBaseAssociationsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("KnowledgeBaseAssociationsPageIndex")
        End If

        BindData()

        ' The saved highlight is a row index within the current page. It is applied only when it
        ' is below the row count, so an index left over from a longer page is ignored.
        If Not IsNothing(Session("HighlightedKnowledgeBaseAssociationID")) AndAlso CInt(Session("HighlightedKnowledgeBaseAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedKnowledgeBaseAssociationID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        ' This runs only on the first load so that edits made on later postbacks are not
        ' overwritten by the stored row.
        If Not IsNothing(Session("RecordLockKnowledgeBaseAssociationID")) And Not Page.IsPostBack Then
            'if you have record lock information in your session - put it on the aspx

            objDBCalls = CreateObject("EasyAccess.biz")

            ' The filter is built from the locked association ID, and only that single row is
            ' requested.
            rsKnowledgeBaseAssociation = objDBCalls.EAGet("Association", "*", "AssociationID =" & Session("RecordLockKnowledgeBaseAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsKnowledgeBaseAssociation.EOF Then rsKnowledgeBaseAssociation.MoveFirst()

            If Not rsKnowledgeBaseAssociation.EOF Then
                ' The order decides which side of the row feeds the edit fields. "Primary" maps
                ' EAModule, PrimaryDescription and PrimaryAssociationType onto the associated
                ' controls. Any other value, including unset, maps AssociatedEAModule,
                ' SecondaryDescription and SecondaryAssociationType instead. Null columns leave
                ' their control untouched.
                If Session("KnowledgeBaseAssociationOrder") = "Primary" Then
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = rsKnowledgeBaseAssociation.Fields("AssociatedEAModuleID").Value
                    ' If the text is not in the list, FindByText returns Nothing and IndexOf gives
                    ' -1, which clears the selection.
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rsKnowledgeBaseAssociation.Fields("EAModule").Value))
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = rsKnowledgeBaseAssociation.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("Description").Value) Then Description.Text = rsKnowledgeBaseAssociation.Fields("Description").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = rsKnowledgeBaseAssociation.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("EAModuleID").Value) Then EAModuleID.Text = rsKnowledgeBaseAssociation.Fields("EAModuleID").Value
                    ' The type is matched by item text. Because each type appears as text once per
                    ' pairing, the first matching item is selected.
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rsKnowledgeBaseAssociation.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rsKnowledgeBaseAssociation.Fields("Status").Value))
                Else
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("EAModuleID").Value) Then AssociatedID.Text = rsKnowledgeBaseAssociation.Fields("EAModuleID").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rsKnowledgeBaseAssociation.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = rsKnowledgeBaseAssociation.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("Description").Value) Then Description.Text = rsKnowledgeBaseAssociation.Fields("Description").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = rsKnowledgeBaseAssociation.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = rsKnowledgeBaseAssociation.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rsKnowledgeBaseAssociation.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(rsKnowledgeBaseAssociation.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rsKnowledgeBaseAssociation.Fields("Status").Value))
                End If
            End If
            rsKnowledgeBaseAssociation.Close()

            objDBCalls = Nothing

            ' The locked association ID is kept on the page, and the add and delete buttons are
            ' relabelled from Application text for modify mode.
            AssociationDBID.Text = Session("RecordLockKnowledgeBaseAssociationID")
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
            ' In modify mode the Yes/No choice, the module ID and the associated module cannot be
            ' changed.
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        ' Datagrid2 is bound only on postbacks, with its saved page index restored before binding.
        If Page.IsPostBack Then
            'if the user hit the back button to return to a page
            If Not IsNothing(Session("KnowledgeBaseAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("KnowledgeBaseAssociationsDatagrid2PageIndex")
            End If

            BindData2()
        End If

        'retrieve if non Post back page
        If Not Page.IsPostBack Then

            ' This runs after the locked-record fill, so any field it sets overrides the values
            ' loaded above.
            RestoreDirtyData()

        End If

' The label is also reached on the normal path, where Err.Number is 0 and no message is shown.
Err_:
        If Err.Number <> 0 Then ShowErrorMessage(Err.Description)
    End Sub

#End Region

End Class
