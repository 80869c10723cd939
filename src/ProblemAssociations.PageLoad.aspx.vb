' Builds the problem associations page on each request. It redirects contact logins, applies the
' session culture and sets the header labels from Application strings keyed by language. It fills
' the module, association type and status dropdowns from the EasyAccess.biz component, binds the
' grids and restores the highlighted row. When a locked association ID is in session on a first
' request, it loads that association into the edit form and switches the form to modify mode. All
' state passes through session keys, and each handler jumps to its ErrorHandler label when tracing
' is off.
Imports System.Web.UI.WebControls


Partial Public Class ProblemAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When session Tracing is the string "False", any runtime error jumps to ErrorHandler and
        ' the rest of the load is skipped; otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0
        'put user code to initialize the page here
        Dim objBiz As Object 'EasyAccess.Biz
        Dim rs As New ADODB.Recordset
        ' Contact and LDAP contact logins may not use this page; Response.Redirect ends the
        ' response, so nothing below runs for them.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then Response.Redirect(Session("ConsolePage"))

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 leaves the session culture unchanged.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If


        ErrorMessage.Text = ""

        ' A locked problem ID replaces the current problem, so the labels below name the locked
        ' problem.
        If Not IsNothing(Session("RecordLockProblemID")) Then
            Session.Remove("CurrentProblem")
            Session.Add("CurrentProblem", Session("RecordLockProblemID"))
        End If

        If Not IsNothing(Session("CurrentProblem")) Then
            ' Labels read Application items keyed by language plus phrase, so with language
            ' "English" the key is "English Associations for Problem", followed by a space and the
            ' problem ID.
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Problem") & " " & Session("CurrentProblem")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Problem") & " " & Session("CurrentProblem")
        Else
            AssociationLabel.Text = Application.Item(Session("Language") & " Problem Associations")
        End If


        'do all expensive processing normally done on Load
        'when page is requested via a link or from the menu
        If Not Page.IsPostBack Then
            LoadTooltips()
        End If

        If Session("Language") <> "English" Then Translate()

        ' Dropdown items persist across postbacks, so each list is filled only while empty; the
        ' blank first item lets a user leave the field unset.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' At most 100 licensed modules, sorted ascending; the same names go into both module
            ' dropdowns.
            rs = objBiz.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                EAModule.Items.Add(rs.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rs.Fields("EAModule").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' The field argument carries a UNION, so each valid type pair comes back in both
            ' directions; a pair (A, B) yields rows A->B and B->A.
            rs = objBiz.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Problem' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Problem' or EAModule = 'Global')", 100, "C1, C2 Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                AssociationType.Items.Add(rs.Fields("C1").Value)
                ' Text shows the type seen from this problem's side, and Value holds the matching
                ' reverse type for the other side.
                AssociationType.Items.Item(AssociationType.Items.Count - 1).Text = rs.Fields("C1").Value
                AssociationType.Items.Item(AssociationType.Items.Count - 1).Value = rs.Fields("C2").Value
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            ' Statuses come from the component's list for the "Association" kind.
            rs = objBiz.getStatusList("Association", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        ' The saved page index must be set before BindData so that the grid binds the page the
        ' user last viewed.
        If Not IsNothing(Session("ProblemAssociationsPageIndex")) Then DataGrid1.CurrentPageIndex = Session("ProblemAssociationsPageIndex")

        BindData()
        ' The saved value is a row index within the current page, applied only after binding and
        ' only when it is below the bound row count.
        If Not IsNothing(Session("HighlightedProblemAssociationID")) AndAlso CInt(Session("HighlightedProblemAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedProblemAssociationID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        'Put user code to initialize the page here
        If Not IsNothing(Session("RecordLockProblemAssociationID")) And Not Page.IsPostBack Then

            objBiz = CreateObject("EasyAccess.biz")
            ' The locked association is fetched by its numeric ID; CLng makes sure only a number
            ' is placed in the filter.
            rs = objBiz.EAGet("Association", "*", "AssociationID =" & CLng(Session("RecordLockProblemAssociationID")), 1, "AssociationID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()
            If Not rs.EOF Then
                ' The stored order tells which side of the association this problem is on. For the
                ' secondary side, each field pair is swapped, so the form always shows this
                ' problem as primary and the other record as associated.
                If Session("ProblemAssociationOrder") = "Primary" Then
                    If Not IsDBNull(rs.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = rs.Fields("AssociatedEAModuleID").Value
                    ' FindByText returns Nothing when no item matches, and IndexOf then gives -1,
                    ' which clears the selection.
                    If Not IsDBNull(rs.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rs.Fields("EAModule").Value))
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
            objBiz = Nothing
            ' This switches the form to edit mode by relabelling the buttons and locking the
            ' module fields, so the association's endpoints cannot be changed.
            AssociationDBID.Text = Session("RecordLockProblemAssociationID")
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        If Page.IsPostBack Then
            ' The second grid is bound only on postbacks, with its own saved page index.
            If Not IsNothing(Session("ProblemAssociationsDatagrid2PageIndex")) Then Datagrid2.CurrentPageIndex = Session("ProblemAssociationsDatagrid2PageIndex")
            BindData2()
        End If
        ' Runs only on the first request, after every dropdown and the locked record have been
        ' filled.
        If Not Page.IsPostBack Then RestoreDirtyData()
ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0
        ' The session is abandoned before the redirect, because Response.Redirect ends the
        ' response.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Public Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0
        Dim objBiz As Object 'EasyAccess.Biz
        objBiz = CreateObject("EasyAccess.biz")
        ' If the call fails with tracing off, the function returns the default Date value.
        GetServerTime = objBiz.GetServerTime
        objBiz = Nothing
ErrorHandler:
    End Function

End Class
