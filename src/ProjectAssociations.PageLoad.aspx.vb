' Runs when the project associations page loads: it sends contact logins away, sets captions,
' fills three dropdowns from the business layer, restores grid paging and a highlighted row, loads
' a locked association into the edit fields and shows counts of records tied to the project. Data
' comes through late-bound objects: "EasyAccess.biz" returns ADO recordsets and "BizClass.NET"
' returns DataSets. Session keys carry state in from other pages, such as the locked project and
' association IDs, grid page indexes, the highlighted row and the association order. The dropdowns
' are filled before the locked record picks items in them, and DataGrid1 is bound before the
' highlight index is checked against its rows.
Imports System.Drawing

Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error trap is set only when Tracing is the string "False". In any other case, errors
        ' are not caught here.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Contact logins never reach the rest of the page. Response.Redirect ends the request by
        ' raising ThreadAbortException, which the handler below ignores.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))
        ErrorMessage.Text = ""
        ' Applies the stored locale only when it is present and nonzero, so dates and numbers
        ' format for the user.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If


        Dim EasyAccess As Object
        Dim rstModule As New ADODB.Recordset
        Dim ds As DataSet

        ' A locked project ID replaces CurrentProject, so the captions below name the locked
        ' project.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            Session.Remove("CurrentProject")
            Session.Add("CurrentProject", Session("RecordLockProjectID"))
        End If

        'added conditional for record lock.
        If Not IsNothing(Session("CurrentProject")) Then
            ' Caption text comes from Application entries keyed by the session language plus an
            ' English phrase.
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Project") & " " & Session("ProjectName")
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Project") & " " & Session("CurrentProject")
        Else
            AssociationLabel.Text = Application.Item(Session("Language") & " Project Associations")
        End If

        ' Tooltips and translation run on the first load only.
        If Not Page.IsPostBack Then
            LoadTooltips()
        End If

        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' Each dropdown is filled only while it is empty, so the query is not repeated once its
        ' items persist across postbacks. The leading blank item gives a no-selection choice. Both
        ' module lists get the same entries.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            EasyAccess = CreateObject("EasyAccess.biz")
            ' Asks for EAModule rows whose Status is Licensed, sorted ascending, passing the login
            ' type, login ID and session ID with the call.
            rstModule = EasyAccess.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is guarded because calling it on an empty recordset raises an error.
            If Not rstModule.EOF Then rstModule.MoveFirst()
            While Not rstModule.EOF
                EAModule.Items.Add(rstModule.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(rstModule.Fields("EAModule").Value)
                rstModule.MoveNext()
            End While
            rstModule.Close()
            EasyAccess = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")
            EasyAccess = CreateObject("EasyAccess.biz")
            ' The column text splices a UNION into the query, so each valid Project or Global type
            ' pair comes back in both directions. C1 becomes the item text and C2 its value. For
            ' example, a Primary "Parent" with Secondary "Child" yields one item Parent→Child and
            ' one item Child→Parent.
            rstModule = EasyAccess.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Project' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Project' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rstModule.EOF Then rstModule.MoveFirst()
            While Not rstModule.EOF
                AssociationType.Items.Add(rstModule.Fields("C1").Value)
                ' Add gives the item its text as both text and value, so the value is then
                ' replaced with the paired type.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = rstModule.Fields("C1").Value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = rstModule.Fields("C2").Value
                rstModule.MoveNext()
            End While
            rstModule.Close()
            EasyAccess = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            EasyAccess = CreateObject("EasyAccess.biz")
            ' Statuses come from a dedicated list call for the Association category rather than
            ' from EAGet.
            rstModule = EasyAccess.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rstModule.EOF Then rstModule.MoveFirst()
            While Not rstModule.EOF
                Status.Items.Add(rstModule.Fields("Status").Value)
                rstModule.MoveNext()
            End While
            rstModule.Close()
            EasyAccess = Nothing
        End If


        'BRING IN DATAGRID PAGING FROM A DETAIL FORM.
        If Not IsNothing(Session("ProjectAssociationsPageIndex")) Then
            ' The page index is restored before binding, so the grid opens on the page the user
            ' left.
            DataGrid1.CurrentPageIndex = Session("ProjectAssociationsPageIndex")
        End If

        'THIS IS TO POPULATE THE DATAGRID TO CONSTRUCT IT.
        BindData()

        'IF THERE IS A HIGHLIGHTED ROW THAT FIRES FROM ON ANOTHER PAGE, HIGHLIGHT THE ROW AND MAKE THE DATASESSION EQUAL TO THE VALUE BEING SENT FROM THE OTHER PAGE
        If Not IsNothing(Session("HighlightedProjectAssociationID")) AndAlso CInt(Session("HighlightedProjectAssociationID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session("HighlightedProjectAssociationID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If


        ' On first load, a locked association ID pulls that single record into the edit fields.
        ' The dropdowns filled above must already hold the values it selects.
        If Not IsNothing(Session("RecordLockProjectAssociationID")) And Page.IsPostBack = False Then
            EasyAccess = CreateObject("EasyAccess.biz")
            ' The ID is concatenated straight into the filter, and at most one row is requested.
            rstModule = EasyAccess.EAGet("Association", "*", "AssociationID =" & Session("RecordLockProjectAssociationID"), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rstModule.EOF Then rstModule.MoveFirst()
            If Not rstModule.EOF Then


                ' The order flag picks which record columns feed the form. The two branches swap
                ' the module IDs, the descriptions and the association type column, while
                ' Description and Status map the same way in both.
                If Session("ProjectAssociationOrder") = "Primary" Then

                    If Not IsDBNull(rstModule.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = rstModule.Fields("AssociatedEAModuleID").Value
                    ' When FindByText finds no item with that text, it returns Nothing and IndexOf
                    ' gives -1, which leaves the list with no selection.
                    If Not IsDBNull(rstModule.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rstModule.Fields("EAModule").Value))
                    If Not IsDBNull(rstModule.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = rstModule.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rstModule.Fields("Description").Value) Then Description.Text = rstModule.Fields("Description").Value
                    If Not IsDBNull(rstModule.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = rstModule.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rstModule.Fields("EAModuleID").Value) Then EAModuleID.Text = rstModule.Fields("EAModuleID").Value
                    If Not IsDBNull(rstModule.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rstModule.Fields("PrimaryAssociationType").Value))
                    If Not IsDBNull(rstModule.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rstModule.Fields("Status").Value))

                Else

                    If Not IsDBNull(rstModule.Fields("EAModuleID").Value) Then AssociatedID.Text = rstModule.Fields("EAModuleID").Value
                    If Not IsDBNull(rstModule.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(rstModule.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(rstModule.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = rstModule.Fields("SecondaryDescription").Value
                    If Not IsDBNull(rstModule.Fields("Description").Value) Then Description.Text = rstModule.Fields("Description").Value
                    If Not IsDBNull(rstModule.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = rstModule.Fields("PrimaryDescription").Value
                    If Not IsDBNull(rstModule.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = rstModule.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(rstModule.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(rstModule.Fields("SecondaryAssociationType").Value))
                    If Not IsDBNull(rstModule.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(rstModule.Fields("Status").Value))

                End If

            End If
            rstModule.Close()
            EasyAccess = Nothing
            ' The page switches to modify mode: the record ID is kept on the page, the buttons get
            ' the modify and delete captions, and the fields that identify the association are
            ' disabled.
            AssociationDBID.Text = Session("RecordLockProjectAssociationID")
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If

        ' The second grid is bound only on postbacks, and its saved page index is applied before
        ' binding.
        If Page.IsPostBack Then
            If Not IsNothing(Session("ProjectAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("ProjectAssociationsDatagrid2PageIndex")
            End If
            BindData2()
        End If

        If Page.IsPostBack = False Then
            ' This runs after the locked record has filled the fields, so whatever it sets on them
            ' comes last.
            RestoreDirtyData()
        End If

        'added a numeric check on project id to prevent decimals
        If Not IsNothing(Session("RecordLockProjectID")) AndAlso IsNumeric(Session("RecordLockProjectID")) Then
            ds = New DataSet
            EasyAccess = CreateObject("BizClass.NET")
            ' This block repeats seven times, once per related table: fetch up to 999 matching
            ' rows, then, if any exist, make the link dark blue and bold and show the count with a
            ' singular or plural word. For example, 1 row shows "1  Worklog" and 3 rows show "3
            ' Worklogs". With zero rows the link keeps its existing text and style.
            ds = EasyAccess.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Color.DarkBlue
                Worklog.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = ds.Tables(0).Rows.Count & "  Worklog"
                Else
                    Worklog.Text = ds.Tables(0).Rows.Count & "  Worklogs"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ds = EasyAccess.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Resources.ForeColor = Color.DarkBlue
                Resources.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Resources.Text = ds.Tables(0).Rows.Count & "  Resource"
                Else
                    Resources.Text = ds.Tables(0).Rows.Count & "  Resources"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ds = EasyAccess.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Phases.ForeColor = Color.DarkBlue
                Phases.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Phases.Text = ds.Tables(0).Rows.Count & "  Phase"
                Else
                    Phases.Text = ds.Tables(0).Rows.Count & "  Phases"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ds = EasyAccess.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Items.ForeColor = Color.DarkBlue
                Items.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Items.Text = ds.Tables(0).Rows.Count & "  Item"
                Else
                    Items.Text = ds.Tables(0).Rows.Count & "  Items"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ' Attachments are shared across modules, so the filter also requires the Project
            ' module.
            ds = EasyAccess.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = ds.Tables(0).Rows.Count & "  Attachment"
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & "  Attachments"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ' An association counts when the project is on either side of it.
            ds = EasyAccess.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & "  Association"
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & "  Associations"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing

            EasyAccess = CreateObject("BizClass.NET")
            ' Dependencies are counted only where the project is the EAModule side.
            ds = EasyAccess.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Dependencies.ForeColor = Color.DarkBlue
                Dependencies.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Dependencies.Text = ds.Tables(0).Rows.Count & "  Dependency"
                Else
                    Dependencies.Text = ds.Tables(0).Rows.Count & "  Dependencies"
                End If
            End If
            ds.Dispose()
            EasyAccess = Nothing
        End If

        ' Without this exit, the normal path would fall through into the error handler.
        Exit Sub

' Any error trapped above lands here and ends the load, showing its description and leaving the
' remaining steps undone.
ErrorHandler:
        ' Quotes inside the error text are doubled and line breaks become spaces, so the VBScript
        ' string literal stays valid on one line. The message is shown in a browser MsgBox titled
        ' from the session.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
