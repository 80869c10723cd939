Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports FreeTextBoxControls

Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds and binds the second results grid on the asset associations page from two session
    ''' values: a SQL where fragment and the name of the module to search. For the chosen module it
    ''' checks read permission and picks four source columns, aliased C1 to C4, with localized
    ''' headers and a sort order. It then fetches rows through a late-bound business object,
    ''' rebuilds the grid columns and restores the saved page and highlighted row. Finally it fills
    ''' the paging and count labels, and failures appear as a VBScript message box written into
    ''' ErrorMessage.
    ''' </summary>
    Sub BindData2()

        ' The handler is installed only when the Tracing session value equals the string False.
        ' When Tracing holds any other value or is missing (a missing value compares equal only to
        ' an empty string), runtime errors are not trapped here and propagate out of this method
        ' to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim dtsGrid As New DataSet
        ' Holds a raw SQL condition; some module blocks below extend it by string concatenation
        ' before it is handed to the query call.
        Dim sSQLWhere As String

        'Determine the where conditions to appear in the select statement
        If Not IsNothing(Session("AssetAssociationSearchCriteria")) Then
            ' The stored criteria is a SQL condition string. Several modules below wrap it in
            ' parentheses and append an ID filter, so it must be a complete boolean expression on
            ' its own.
            sSQLWhere = Session("AssetAssociationSearchCriteria")
        Else
            ' Without saved criteria there is nothing to search. The labels are blanked and the
            ' grid hidden so results from an earlier search do not linger, and the method returns
            ' before any permission check or query.
            sSQLWhere = "1=2"

            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""

            ' The grid is not rebound on this path; hiding it keeps it out of the rendered page.
            Datagrid2.Dispose()
            Datagrid2.Visible = False

            Exit Sub
        End If

        'Check that there is a module to query...
        If IsNothing(Session("AssetAssociationSearchEAModule")) Then
            ' This is the same early exit, taken when the module name is missing. That is also the
            ' state left behind after a failed permission check below removes this session key.
            sSQLWhere = "1=2"

            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""

            Datagrid2.Dispose()
            Datagrid2.Visible = False

            Exit Sub
        Else

        End If


        Dim iMaxRows As Object = Session("MaxRows")
        Dim sEAModule As String
        Dim sColumnNames As String
        Dim sColumn1Header As String
        Dim sColumn2Header As String
        Dim sColumn3Header As String
        Dim sColumn4Header As String
        Dim oObject As Object
        Dim sSort As Object
        Dim iNumRecords As Object

        ' The module name selects one of the If blocks below by an exact string match against each
        ' literal as written, for example ProblemWorklog with a lower-case l. The blocks are
        ' independent Ifs rather than ElseIf, but their values are distinct, so at most one runs.
        ' A name matching none leaves sColumnNames unset, and the method then leaves at the column
        ' check.
        sEAModule = Session("AssetAssociationSearchEAModule")

        If sEAModule = "Incident" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            ' Single quotes in the login ID are doubled, which is the usual escaping for a value
            ' placed inside a quoted SQL literal. This block checks read rights under the Incident
            ' module name.
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ' The refusal text is looked up in Application state under a key made of the
                ' session language followed by the English sentence, and it is emitted as a
                ' client-side VBScript MsgBox. Removing the module key makes the next call take
                ' the missing-module exit instead of repeating this message.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            ' Aliasing the four columns to C1 through C4 lets the single grid layout below serve
            ' every module. Here the module name plus ID yields IncidentID as C1.
            sColumnNames = sEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " IncidentID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " ContactID")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            ' A descending sort on the ID lists the highest IDs first.
            sSort = "IncidentID Desc"
            ' The saved criteria is parenthesized before the ID filter is appended, so an OR
            ' inside it cannot bypass the filter. For example, Status='Open' OR Status='New'
            ' becomes (Status='Open' OR Status='New') And IncidentID > 0, which drops rows whose
            ' ID is zero or negative.
            sSQLWhere = "(" & sSQLWhere & ") And IncidentID > 0"
        End If

        ' Problem records are gated on read rights for Incident rather than a Problem permission.
        ' The saved criteria is used unchanged, with no ID filter appended.
        If sEAModule = "Problem" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " ProblemID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " ContactID")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "ProblemID Desc"
        End If

        ' KnownError likewise checks Incident read rights and adds no ID filter, so only the saved
        ' criteria limits the rows.
        If sEAModule = "KnownError" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " KnownErrorID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " ContactID")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "KnownErrorID Desc"
        End If

        ' Asset checks permission under its own module name, and the condition below limits
        ' results to AssetID > 0.
        If sEAModule = "Asset" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            ' C3 comes from a column named Asset, which is distinct from the AssetName column
            ' shown in C2.
            sColumnNames = sEAModule & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            sColumn1Header = Application.Item(Session("Language") & " AssetID")
            sColumn2Header = Application.Item(Session("Language") & " Asset Name")
            sColumn3Header = Application.Item(Session("Language") & " Asset")
            sColumn4Header = Application.Item(Session("Language") & " Owner")
            sSort = "AssetID Desc"
            sSQLWhere = "(" & sSQLWhere & ") And AssetID > 0"
        End If

        ' Component is gated on Asset read rights and, like Asset, is filtered to positive IDs.
        If sEAModule = "Component" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " ComponentID")
            sColumn2Header = Application.Item(Session("Language") & " Component")
            sColumn3Header = Application.Item(Session("Language") & " Name")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "ComponentID Desc"
            sSQLWhere = "(" & sSQLWhere & ") And ComponentID > 0"
        End If

        ' Change checks its own permission name and appends a ChangeID > 0 condition to the
        ' parenthesized criteria.
        If sEAModule = "Change" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " ChangeID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " ContactID")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "ChangeID Desc"
            sSQLWhere = "(" & sSQLWhere & ") And ChangeID > 0"
        End If


        ' Task shares the Change permission and refusal message but filters on its own TaskID
        ' column.
        If sEAModule = "Task" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " TaskID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " ContactID")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "TaskID Desc"
            sSQLWhere = "(" & sSQLWhere & ") And TaskID > 0"
        End If

        ' Contact is the one module whose C1 comes from Contact_ID with an underscore, while C2
        ' and the sort use ContactID. The grid's data key here is therefore the Contact_ID value,
        ' not the ContactID shown in the second column.
        If sEAModule = "Contact" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " ContactID")
            sColumn3Header = Application.Item(Session("Language") & " Firstname")
            sColumn4Header = Application.Item(Session("Language") & " LastName")
            ' Contact results are sorted ascending by ContactID, unlike the descending ID sorts of
            ' the ticket-style modules.
            sSort = "ContactID Asc"
        End If

        ' Company is gated on Contact read rights and sorted alphabetically by name.
        If sEAModule = "Company" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " CompanyName")
            sColumn3Header = Application.Item(Session("Language") & " City")
            sColumn4Header = Application.Item(Session("Language") & " State/Prov")
            sSort = "CompanyName Asc"
        End If

        ' PurchaseOrder checks its own permission and sorts on the purchase order number,
        ' descending, rather than on the ID column.
        If sEAModule = "PurchaseOrder" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Purchase Order Information.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " PurchaseOrder")
            sColumn3Header = Application.Item(Session("Language") & " Status")
            sColumn4Header = Application.Item(Session("Language") & " Supplier")
            sSort = "PurchaseOrder Desc"
        End If

        ' KnowledgeBase is gated on Incident read rights. Its column names are written out in full
        ' because they carry a KB prefix rather than the module name plus ID.
        If sEAModule = "KnowledgeBase" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Summary")
            sColumn3Header = Application.Item(Session("Language") & " Status")
            sColumn4Header = Application.Item(Session("Language") & " Description")
            sSort = "KBID Desc"
        End If

        ' WhiteBoard checks its own permission name, and C2 carries the posting date.
        If sEAModule = "WhiteBoard" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Posting Date")
            sColumn3Header = Application.Item(Session("Language") & " Status")
            sColumn4Header = Application.Item(Session("Language") & " Message")
            sSort = "WhiteBoardID Desc"
        End If

        ' The SLA block sets only columns, headers and sort. No permission check runs for this
        ' module, so the query goes ahead for any user who reaches this method with SLA selected.
        If sEAModule = "SLA" Then

            sColumnNames = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " SLAName")
            sColumn3Header = Application.Item(Session("Language") & " Enabled")
            sColumn4Header = Application.Item(Session("Language") & " SLA Module")
            sSort = "SLAID Asc"
        End If

        ' The work-log blocks below name their columns in full. This one is gated on its parent
        ' module, Incident.
        If sEAModule = "IncidentWorkLog" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Worklog Date")
            sColumn3Header = Application.Item(Session("Language") & " Agent")
            sColumn4Header = Application.Item(Session("Language") & " Comments")
            sSort = "WorkLogID Desc"
        End If

        ' Task work logs are gated on Change read rights, the same as Task itself.
        If sEAModule = "TaskWorkLog" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Worklog Date")
            sColumn3Header = Application.Item(Session("Language") & " Agent")
            sColumn4Header = Application.Item(Session("Language") & " Comments")
            sSort = "TaskWorkLogID Desc"
        End If

        ' Change work logs are also gated on Change read rights.
        If sEAModule = "ChangeWorkLog" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " WorkLogDate")
            sColumn3Header = Application.Item(Session("Language") & " Agent")
            sColumn4Header = Application.Item(Session("Language") & " Comments")
            sSort = "ChangeWorkLogID Desc"
        End If

        ' ProblemWorklog checks a Problem permission and names Problem Management in its message,
        ' while the Problem block above checks Incident.
        If sEAModule = "ProblemWorklog" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Problem")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Problem Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " WorkLogDate")
            sColumn3Header = Application.Item(Session("Language") & " Agent")
            sColumn4Header = Application.Item(Session("Language") & " Comments")
            sSort = "ProblemWorklogID Desc"
        End If

        ' This work-log block checks permission under its own name, KnownErrorWorklog, while its
        ' refusal message names the Incident Management module.
        If sEAModule = "KnownErrorWorklog" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " WorkLogDate")
            sColumn3Header = Application.Item(Session("Language") & " Agent")
            sColumn4Header = Application.Item(Session("Language") & " Comments")
            sSort = "KnownErrorWorklogID Desc"
        End If

        ' Survey checks its own permission. C4 shows the survey's module column, and results are
        ' sorted by SurveyID ascending.
        If sEAModule = "Survey" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Survey module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " SurveyName")
            sColumn3Header = Application.Item(Session("Language") & " Status")
            sColumn4Header = Application.Item(Session("Language") & " Module")
            sSort = "SurveyID Asc"
        End If

        ' Site, BusinessUnit, Organization and Department are each gated on Contact read rights
        ' and sorted ascending by their name column.
        If sEAModule = "Site" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Parent Company")
            sColumn4Header = Application.Item(Session("Language") & " BusinessUnitName")
            sSort = "SiteName Asc"
        End If

        If sEAModule = "BusinessUnit" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Parent Company")
            sColumn4Header = Application.Item(Session("Language") & " Street Address")
            sSort = "BusinessUnitName Asc"
        End If

        If sEAModule = "Organization" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Parent Company")
            sColumn4Header = Application.Item(Session("Language") & " BusinessUnitName")
            sSort = "OrganizationName Asc"
        End If

        If sEAModule = "Department" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Parent Company")
            sColumn4Header = Application.Item(Session("Language") & " Parent Business Unt")
            sSort = "DepartmentName Asc"
        End If

        ' Project checks its own permission name and sorts alphabetically by project name.
        If sEAModule = "Project" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", sEAModule)
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Type")
            sColumn4Header = Application.Item(Session("Language") & " Status")
            sSort = "ProjectName Asc"
        End If

        ' Software is gated on Asset read rights.
        If sEAModule = "Software" Then

            'Determine that the user has permissions to read this information
            Dim bResult As Boolean
            bResult = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
            If bResult = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            sColumnNames = sEAModule & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            sColumn1Header = Application.Item(Session("Language") & " ID")
            sColumn2Header = Application.Item(Session("Language") & " Name")
            sColumn3Header = Application.Item(Session("Language") & " Description")
            sColumn4Header = Application.Item(Session("Language") & " Publisher")
            sSort = "SoftwareName Asc"
        End If

        'Check that there is a column names string...
        If sColumnNames = "" Then
            ' sColumnNames stays Nothing when no block matched, and in VB a Nothing string equals
            ' "". An unknown module therefore exits here, leaving the grid and labels as the
            ' previous request left them.
            Exit Sub
        Else

        End If

        'Only provide the search results if the EAModule variable was sent in...
        If Trim(sEAModule).Length = 0 Then
        Else
            'Create or populate the EA Recordset
            oObject = CreateObject("BizClass.NET")
            ' The business object is created late-bound by its ProgID, so EAGet is resolved only
            ' at run time. It receives the module, the column list, the where condition, the row
            ' limit, the sort, and the login type, login ID and session ID. Its result is first
            ' held in iNumRecords, moved into dtsGrid, and then iNumRecords is reused for the row
            ' count.
            iNumRecords = oObject.EAGet(sEAModule, sColumnNames, sSQLWhere, Session("MaxRows"), sSort, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Assigning the returned object to the DataSet variable is a run-time conversion. A
            ' result of any other type raises an error here, which goes to the handler when it is
            ' installed.
            dtsGrid = iNumRecords
            ' Rows.Count covers every row returned across all grid pages, whereas Items.Count
            ' further down covers only the current page.
            iNumRecords = dtsGrid.Tables(0).Rows.Count

            'Label the datagrid columns
            Datagrid2.Columns.Clear()
            ' With C1 as the key field, each row's DataKeys entry is the module's ID value, so
            ' command handling can read it without parsing cell text.
            Datagrid2.DataKeyField = "C1"

            Dim btnColumn As New ButtonColumn
            btnColumn.HeaderText = sColumn1Header
            btnColumn.DataTextField = "C1"
            ' Clicking the ID link raises the grid's ItemCommand event with this command name, so
            ' handling code must match the literal C1_Click.
            btnColumn.CommandName = "C1_Click"
            btnColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
            ' Columns are rebuilt on every call because the headers change per module. The
            ' clickable ID column goes in first so that positions one to four line up with C1 to
            ' C4.
            Datagrid2.Columns.Add(btnColumn)

            Dim bndColumn2 As New BoundColumn
            bndColumn2.HeaderText = sColumn2Header
            bndColumn2.DataField = "C2"
            Datagrid2.Columns.Add(bndColumn2)

            Dim bndColumn3 As New BoundColumn
            bndColumn3.HeaderText = sColumn3Header
            bndColumn3.DataField = "C3"
            Datagrid2.Columns.Add(bndColumn3)

            Dim bndColumn4 As New BoundColumn
            bndColumn4.HeaderText = sColumn4Header
            bndColumn4.DataField = "C4"
            Datagrid2.Columns.Add(bndColumn4)

            'When flipping back and forth between tabs, verify that the same page of the datagrid is redisplayed...
            If Not IsNothing(Session("AssetAssociationsDatagrid2PageIndex")) Then
                ' Restoring the saved page index lets the user switch tabs and come back to the
                ' same page. It is set before DataBind so that the bind renders that page's rows.
                Datagrid2.CurrentPageIndex = Session("AssetAssociationsDatagrid2PageIndex")
            End If

            'Populate the datagrid
            Datagrid2.DataSource = dtsGrid.Tables(0)
            ' After binding, Items holds only the rows of the current page, while PageCount
            ' reflects the whole table.
            Datagrid2.DataBind()

            'Check to see if there are matching results
            If Datagrid2.Items.Count = 0 Then
                ' When no rows appear on this page, both the paging label and the grid are hidden.
                PageLabel2.Visible = False
                Datagrid2.Visible = False

                'Hide the number of records returned if the user is not searching...
                If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                    ' Both branches blank the count. The second branch also turns the label white,
                    ' the color used when results are shown.
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = ""
                    NumFoundLabel2.ForeColor = Color.White
                End If
            Else
                ' CurrentPageIndex is zero-based, hence the +1. Because + binds tighter than &,
                ' the sum is computed before joining, so index 1 of 4 pages shows Viewing Page 2
                ' Of 4.
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = Color.White
                Datagrid2.Visible = True

                Dim g As Integer
                Dim h As Integer
                ' The first row number assumes twenty rows per page. For CurrentPageIndex 2, g =
                ' (3 × 20) − 19 = 41; with 15 items on that page, h = 41 + 15 − 1 = 55, shown as
                ' Displaying 41-55 Of the total. These figures agree with the grid only when it
                ' shows twenty rows per page.
                g = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19
                h = g + Datagrid2.Items.Count - 1

                ' The total shown is the full row count taken from the first table before binding,
                ' not the page's item count.
                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & g & "-" & h & " " & Application.Item(Session("Language") & " Of") & " " & iNumRecords
                NumFoundLabel2.ForeColor = Color.White
            End If

            ' The DataSet can be released here because DataBind has already built the grid items
            ' from its rows. The business object reference is dropped as well.
            dtsGrid.Dispose()
            oObject = Nothing
        End If

        ' The highlight value is a row position within the current page, not a record ID. AndAlso
        ' keeps CInt from running when it is missing, and the comparison keeps it below the number
        ' of rows shown. This block also runs when no query ran above.
        If Not IsNothing(Session("AssetHighlightedModuleAssociationID")) AndAlso CInt(Session("AssetHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then

            ' Setting SelectedIndex makes SelectedItem available, and the next lines restyle that
            ' row in gray with white text.
            Datagrid2.SelectedIndex = Session("AssetHighlightedModuleAssociationID")

            Datagrid2.SelectedItem.BackColor = Color.Gray
            Datagrid2.SelectedItem.ForeColor = Color.White

        End If

        ' Normal flow stops here so the handler below runs only when an error jumps to it.
        Exit Sub

ErrorHandler:
        ' Double quotes in the error text are doubled, and CR and LF are replaced by spaces, so
        ' the message remains a valid one-line VBScript string literal inside the emitted script.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

End Class
