Imports Microsoft
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Imports System.Data.OleDb
Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Datagrid2 with records of the module stored in
    ''' Session("KnownErrorAssociationSearchEAModule"), filtered by the WHERE text in
    ''' Session("KnownErrorAssociationSearchCriteria"). A chain of If blocks, one per module name,
    ''' checks read permission and picks four source columns aliased C1 to C4, their translated
    ''' headers and a sort order; EAGet then runs the query, the recordset is copied into a DataSet
    ''' and bound through freshly built columns. Last, the paging labels are set and the page index
    ''' and highlighted row are restored from session.
    ''' </summary>
    Sub BindData2()
        'Function to fill DataGrid2
        If Session("Tracing") = "False" Then
            On Error GoTo DoneTrace
        End If
        Dim MyMessage As New ADODB.Recordset
        Dim MaxRows As Object
        Dim cFieldTask As String, cModuleSingular As String
        Dim FieldTask1Module As String, FieldTask2Summary As String, FieldTask3SReportedDate As String, FieldTask4ProbOwner As String, iMessageCount As Object
        Dim oEABiz As Object, sOrderBy As Object
        Dim sSQL As String, sModule As String, CompareString As String
        ' With no criteria in session there is nothing to search, so the grid is hidden, both
        ' labels are cleared and the method exits before any query.
        If IsNothing(Session("KnownErrorAssociationSearchCriteria")) = False Then
            CompareString = CType(Session("KnownErrorAssociationSearchCriteria"), String)
        Else
            CompareString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        ' A missing module key also hides the grid; the permission blocks below remove this key on
        ' denial, so a later bind after a refusal exits here.
        If IsNothing(Session("KnownErrorAssociationSearchEAModule")) Then
            CompareString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        MaxRows = Session("MaxRows")

        sModule = CType(Session("KnownErrorAssociationSearchEAModule"), String)

        ' Every module block follows one pattern: check read permission (sometimes on a parent
        ' module), on denial show a MsgBox, drop the module key and exit; otherwise build the SQL
        ' column list, then reuse the same four variables for header captions. Only the block
        ' whose name equals sModule runs, and an unmatched name leaves cFieldTask empty.
        If sModule = "Incident" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If


            ' Each entry is "column as Cn" so the grid can bind to fixed names C1 to C4 whatever
            ' the module; here cFieldTask becomes "IncidentID as C1, Summary as C2, ContactID as
            ' C3, Status as C4".
            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Summary" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            ' From here the four FieldTask variables stop holding SQL and hold header text, looked
            ' up in Application as "<language> <key>", for example "English IncidentID".
            cModuleSingular = Application(CType(Session("Language"), String) & " IncidentID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "IncidentID Desc"

            ' The stored criteria are wrapped in parentheses before the extra filter so an OR
            ' inside them stays bound: "Status='Open' or Priority=1" becomes "(Status='Open' or
            ' Priority=1) And IncidentID > 0".
            CompareString = "(" & CompareString & ")" & " And IncidentID > 0"


        End If
        ' Problem records are governed by the Incident read permission rather than a Problem
        ' permission, and no ID filter is added to the criteria.
        If sModule = "Problem" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Summary" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ProblemID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ProblemID Desc"

        End If
        ' Known errors are also governed by the Incident read permission, and the criteria pass to
        ' the query unchanged.
        If sModule = "KnownError" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Summary" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " KnownErrorID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular

            sOrderBy = "KnownErrorID Desc"
        End If

        ' Asset records use their own permission; columns are ID, name, asset and owner, and the
        ' criteria gain "And AssetID > 0".
        If sModule = "Asset" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")

                Exit Sub
            End If
            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "AssetName" & " as C2"
            FieldTask3SReportedDate = "Asset" & " as C3"
            FieldTask4ProbOwner = "Owner" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " AssetID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Asset Name")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Asset")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Owner")
            FieldTask4ProbOwner = cModuleSingular

            sOrderBy = "AssetID Desc"
            CompareString = "(" & CompareString & ")" & " And AssetID > 0"
        End If
        ' Components are governed by the Asset read permission; the criteria gain "And ComponentID
        ' > 0".
        If sModule = "Component" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If


            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Component" & " as C2"
            FieldTask3SReportedDate = "ComponentName" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ComponentID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Component")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ComponentID Desc"
            CompareString = "(" & CompareString & ")" & " And ComponentID > 0"

        End If

        ' This is the first of two blocks matching "Change"; both run in order, so the column
        ' list, headers and sort set here are replaced by the later block, while the ChangeID
        ' filter added here stays in CompareString.
        If sModule = "Change" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Summary" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ChangeID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ChangeID Desc"
            CompareString = "(" & CompareString & ")" & " And ChangeID > 0"

        End If

        ' Tasks are governed by the Change read permission and the criteria gain "And TaskID > 0".
        If sModule = "Task" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Summary" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " TaskID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "TaskID Desc"
            CompareString = "(" & CompareString & ")" & " And TaskID > 0"
        End If

        ' Contacts use their own permission; the grid key comes from column Contact_ID, while
        ' ContactID is shown as the second column and used for the ascending sort.
        If sModule = "Contact" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "_ID" & " as C1"
            FieldTask2Summary = "ContactID" & " as C2"
            FieldTask3SReportedDate = "FirstName" & " as C3"
            FieldTask4ProbOwner = "LastName" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Firstname")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " LastName")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ContactID Asc"


        End If

        ' Companies are governed by the Contact read permission and sorted by name ascending.
        If sModule = "Company" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "CompanyName" & " as C2"
            FieldTask3SReportedDate = "City" & " as C3"
            FieldTask4ProbOwner = "StateProv" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " CompanyName")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " City")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " State")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "CompanyName Asc"

        End If

        ' Purchase orders use their own permission and are sorted by the PurchaseOrder column
        ' descending rather than by their ID.
        If sModule = "PurchaseOrder" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "PurchaseOrder" & " as C2"
            FieldTask3SReportedDate = "Status" & " as C3"
            FieldTask4ProbOwner = "Supplier" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " PurchaseOrder")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Supplier")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "PurchaseOrder Desc"

        End If

        ' The query still targets the table named KnowledgeBase, but its columns carry a KB
        ' prefix, and access is governed by the Incident read permission.
        If sModule = "KnowledgeBase" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Knowledgebase Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "KBID" & " as C1"
            FieldTask2Summary = "KBSummary" & " as C2"
            FieldTask3SReportedDate = "KBStatus" & " as C3"
            FieldTask4ProbOwner = "KBDescription" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Description")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "KBID Desc"

        End If

        ' Whiteboard postings use their own permission; the message column is shown fourth and
        ' rows are sorted by newest ID first.
        If sModule = "WhiteBoard" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "WhiteBoardID" & " as C1"
            FieldTask2Summary = "PostingDate" & " as C2"
            FieldTask3SReportedDate = "Status" & " as C3"
            FieldTask4ProbOwner = "Message" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Posting Date")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Message")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "WhiteBoardID Desc"

        End If

        ' Unlike the other blocks, no CheckPermissions call guards SLA; the columns show the SLA
        ' name, its Enabled flag and the module it applies to, sorted by ID ascending.
        If sModule = "SLA" Then
            FieldTask1Module = "SLAID" & " as C1"
            FieldTask2Summary = "SLAName" & " as C2"
            FieldTask3SReportedDate = "Enabled" & " as C3"
            FieldTask4ProbOwner = "EAModule" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " SLAName")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Enabled")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " SLA Module")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "SLAID Asc"
        End If

        ' sModule "Change" already matched the earlier block, so for Change this block runs
        ' second: the permission check repeats, and its column order (Status as C2, Summary as
        ' C4), headers and sort replace the earlier ones.
        If sModule = "Change" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If
            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "Status" & " as C2"
            FieldTask3SReportedDate = "ContactID" & " as C3"
            FieldTask4ProbOwner = "Summary" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ChangeID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " ContactID")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Summary")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ChangeID Desc"
        End If

        ' Incident work log entries are governed by the Incident read permission; the columns show
        ' the entry date, agent and comments.
        If sModule = "IncidentWorkLog" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "WorkLogID" & " as C1"
            FieldTask2Summary = "WorkLogDate" & " as C2"
            FieldTask3SReportedDate = "Agent" & " as C3"
            FieldTask4ProbOwner = "Comments" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Worklog Date")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Agent")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Comments")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "WorkLogID Desc"

        End If

        ' Task work log entries are governed by the Change read permission, with the same date,
        ' agent and comments layout.
        If sModule = "TaskWorkLog" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "TaskWorkLogID" & " as C1"
            FieldTask2Summary = "WorkLogDate" & " as C2"
            FieldTask3SReportedDate = "Agent" & " as C3"
            FieldTask4ProbOwner = "Comments" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Worklog Date")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Agent")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Comments")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "TaskWorkLogID Desc"

        End If

        ' This denial message is built in plain text rather than through Application, so it is not
        ' translated and names the module directly: "You do not have permission to read
        ' ProblemWorkLog Information."
        If sModule = "ProblemWorkLog" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & "You do not have permission to read " & sModule & " Information.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "ProblemWorkLogID" & " as C1"
            FieldTask2Summary = "WorkLogDate" & " as C2"
            FieldTask3SReportedDate = "Agent" & " as C3"
            FieldTask4ProbOwner = "Comments" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " WorkLogDate")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Agent")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Comments")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ProblemWorkLogID Desc"

        End If
        ' The first of two blocks matching "KnownErrorWorklog" checks the Incident read
        ' permission.
        If sModule = "KnownErrorWorklog" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "KnownErrorWorklogID" & " as C1"
            FieldTask2Summary = "WorkLogDate" & " as C2"
            FieldTask3SReportedDate = "Agent" & " as C3"
            FieldTask4ProbOwner = "Comments" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " WorkLogDate")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Agent")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Comments")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "KnownErrorWorklogID Desc"

        End If

        ' The second matching block checks the permission named KnownErrorWorklog, so a user needs
        ' both permissions; its columns, headers and sort are identical to the first block.
        If sModule = "KnownErrorWorklog" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = "KnownErrorWorklogID" & " as C1"
            FieldTask2Summary = "WorkLogDate" & " as C2"
            FieldTask3SReportedDate = "Agent" & " as C3"
            FieldTask4ProbOwner = "Comments" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " WorkLogDate")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Agent")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Comments")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "KnownErrorWorklogID Desc"

        End If
        ' Surveys use their own permission; the columns show survey name, status and module,
        ' sorted by ID ascending.
        If sModule = "Survey" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", sModule) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If
            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "SurveyName" & " as C2"
            FieldTask3SReportedDate = "SurveyStatus" & " as C3"
            FieldTask4ProbOwner = "SurveyModule" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " SurveyName")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Module")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "SurveyID Asc"
        End If

        ' Sites are governed by the Contact read permission and show their parent company and
        ' business unit, sorted by site name.
        If sModule = "Site" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If
            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "SiteName" & " as C2"
            FieldTask3SReportedDate = "CompanyName" & " as C3"
            FieldTask4ProbOwner = "BusinessUnitName" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Parent Company")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " BusinessUnitName")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "SiteName Asc"
        End If

        ' Business units are governed by the Contact read permission and show parent company and
        ' street address, sorted by name.
        If sModule = "BusinessUnit" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "BusinessUnitName" & " as C2"
            FieldTask3SReportedDate = "CompanyName" & " as C3"
            FieldTask4ProbOwner = "StreetAddress" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Parent Company")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Street Address")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "BusinessUnitName Asc"
        End If

        ' Organizations are governed by the Contact read permission and sorted by organization
        ' name ascending.
        If sModule = "Organization" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "OrganizationName" & " as C2"
            FieldTask3SReportedDate = "CompanyName" & " as C3"
            FieldTask4ProbOwner = "BusinessUnitName" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Parent Company")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " BusinessUnitName")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "OrganizationName Asc"
        End If

        ' Departments are governed by the Contact read permission and sorted by department name
        ' ascending.
        If sModule = "Department" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "DepartmentName" & " as C2"
            FieldTask3SReportedDate = "CompanyName" & " as C3"
            FieldTask4ProbOwner = "BusinessUnitName" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Parent Company")
            FieldTask3SReportedDate = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Parent Business Unt")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "DepartmentName Asc"
        End If

        ' Projects use their own read permission and show name, type and status, sorted by name
        ' ascending.
        If sModule = "Project" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Project") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Project Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "ProjectName" & " as C2"
            FieldTask3SReportedDate = "ProjectType" & " as C3"
            FieldTask4ProbOwner = "Status" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Type")
            FieldTask3SReportedDate = cModuleSingular

            cModuleSingular = Application(CType(Session("Language"), String) & " Status")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "ProjectName Asc"
        End If

        ' Software records are governed by the Asset read permission and sorted by software name
        ' ascending.
        If sModule = "Software" Then
            If Not CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(CType(Session("Language"), String) & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnownErrorAssociationSearchEAModule")
                Exit Sub
            End If

            FieldTask1Module = sModule & "ID" & " as C1"
            FieldTask2Summary = "SoftwareName" & " as C2"
            FieldTask3SReportedDate = "Description" & " as C3"
            FieldTask4ProbOwner = "Publisher" & " as C4"
            cFieldTask = FieldTask1Module & ", " & FieldTask2Summary & ", " & FieldTask3SReportedDate & ", " & FieldTask4ProbOwner

            cModuleSingular = Application(CType(Session("Language"), String) & " ID")
            FieldTask1Module = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Name")
            FieldTask2Summary = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Description")
            FieldTask3SReportedDate = cModuleSingular
            cModuleSingular = Application(CType(Session("Language"), String) & " Publisher")
            FieldTask4ProbOwner = cModuleSingular
            sOrderBy = "SoftwareName Asc"
        End If

        ' No block matched the module name, so no query is run and the grid and labels are left as
        ' they were.
        If cFieldTask = "" Then
            Exit Sub
        End If

        ' Under Option Strict Off the length is used as a Boolean, nonzero meaning True; any name
        ' that reached this point matched a block, so it is never empty here.
        If Trim(sModule).Length Then
            oEABiz = CreateObject("EasyAccess.biz")
            ' EAGet receives the module name as the table, the aliased column list, the filtered
            ' WHERE text, the row cap from Session("MaxRows"), the sort and the caller's
            ' credentials, and its result is cast to an ADO recordset.
            MyMessage = CType(oEABiz.EAGet(sModule, cFieldTask, CompareString, Session.Item("MaxRows"), sOrderBy, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID), ADODB.Recordset)
            ' The recordset's row count is kept for the "of N" total in the results label.
            iMessageCount = MyMessage.RecordCount
            Dim oda As New OleDbDataAdapter
            Dim ds As New DataSet
            Dim ProblemHyperLink As New ButtonColumn

            ' OleDbDataAdapter.Fill copies the ADO recordset into a DataTable named "Results",
            ' which becomes ds.Tables(0) for binding.
            oda.Fill(ds, MyMessage, "Results")
            'Found that Problem Association Datagrd2 would show results from a previous search...  Clearing Columns before binding data
            Datagrid2.Columns.Clear()


            ' Keying the grid on C1 lets row commands recover the record ID through DataKeys.
            Datagrid2.DataKeyField = "C1"
            ProblemHyperLink.HeaderText = FieldTask1Module
            ' C1 is shown as a clickable button column whose ItemCommand carries the command name
            ' "C1_Click".
            ProblemHyperLink.DataTextField = "C1"
            ProblemHyperLink.CommandName = "C1_Click"
            ProblemHyperLink.ItemStyle.ForeColor = Color.Blue

            Datagrid2.Columns.Add(ProblemHyperLink)

            ' The remaining three aliases are plain bound columns, each captioned with the
            ' translated header chosen above.
            Dim BoundColumn1 As New BoundColumn
            BoundColumn1.HeaderText = FieldTask2Summary
            BoundColumn1.DataField = "C2"
            Datagrid2.Columns.Add(BoundColumn1)

            Dim BoundColumn2 As New BoundColumn
            BoundColumn2.HeaderText = FieldTask3SReportedDate
            BoundColumn2.DataField = "C3"
            Datagrid2.Columns.Add(BoundColumn2)

            Dim BoundColumn3 As New BoundColumn
            BoundColumn3.HeaderText = FieldTask4ProbOwner
            BoundColumn3.DataField = "C4"
            Datagrid2.Columns.Add(BoundColumn3)

            ' Binding happens only after all four columns are added; the columns are cleared
            ' before each rebuild so repeated calls never stack extra columns.
            Datagrid2.DataSource = ds.Tables(0)
            Datagrid2.DataBind()

            Dim Initial As Integer
            Dim Final As Integer
            ' With no rows the grid and page label are hidden; criteria text starting with "1=2"
            ' counts as no search made, so the label stays blank instead of showing "No Search
            ' Results".
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                Datagrid2.Visible = False
                If Left(CType(Session("gbl_SearchCriteriaString"), String), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application(CType(Session("Language"), String) & " No Search Results")
                End If
            Else
                ' The page label uses one-based numbering, so index 0 of 3 pages reads "Viewing
                ' Page 1 Of 3".
                PageLabel2.Text = Application(CType(Session("Language"), String) & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application(CType(Session("Language"), String) & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                Datagrid2.Visible = True
                ' Row numbers assume pages of 20 rows: page index 2 gives Initial = 3 * 20 - 19 =
                ' 41, and 7 items on that page give Final = 47, shown as "Displaying 41-47 Of"
                ' plus the total count.
                Initial = (Datagrid2.CurrentPageIndex + 1) * 20 - 19
                Final = Initial + Datagrid2.Items.Count - 1
                NumFoundLabel2.Text = Application(CType(Session("Language"), String) & " Displaying") & " " & Initial & "-" & Final & " " & Application(CType(Session("Language"), String) & " Of") & " " & iMessageCount
                NumFoundLabel2.ForeColor = Color.White
            End If
            ' The adapter is disposed and the recordset closed only if still open, so closing
            ' twice cannot raise an error.
            oda.Dispose()
            If MyMessage.State <> ADODB.ObjectStateEnum.adStateClosed Then MyMessage.Close()
            oEABiz = Nothing

        End If

        ' The saved page index is applied after DataBind and after the labels were computed, so
        ' this call's bound rows and labels used the index the grid held before.
        If IsNothing(CType(Session("KnownErrorAssociationsDatagrid2PageIndex"), Object)) = False Then
            Datagrid2.CurrentPageIndex = CType(Session("KnownErrorAssociationsDatagrid2PageIndex"), Integer)
        End If

        If IsNothing(CType(Session("KnownErrorHighlightedModuleAssociationID"), Object)) = False Then
            ' The saved highlight is a row index stored as text; when it lies outside the bound
            ' rows SelectedItem is Nothing, the colour lines raise an error, and with tracing off
            ' control jumps to DoneTrace.
            Datagrid2.SelectedIndex = CType(CType(Session("KnownErrorHighlightedModuleAssociationID"), String), Integer)
            Datagrid2.SelectedItem.BackColor = Color.Gray
            Datagrid2.SelectedItem.ForeColor = Color.White
        End If
' Every trapped error ends here with no message, leaving the grid and labels in whatever state
' they had reached.
DoneTrace:

    End Sub


End Class
