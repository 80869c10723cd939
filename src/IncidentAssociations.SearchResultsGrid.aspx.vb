Imports System
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports System.Web.UI

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Binds the second grid from two session values: the Where clause in
    ''' IncidentAssociationSearchCriteria, which Search_Click stores, and the module name in
    ''' IncidentAssociationSearchEAModule. The module picks a Read permission check, a field list
    ''' aliased C1 to C4, four localized headers and a sort string. EAGet then returns up to
    ''' Session("MaxRows") rows, which are bound to columns rebuilt on each call, with the page
    ''' index and highlighted row restored from session.
    ''' </summary>
    Sub BindData2()
        ' An error jumps to Err_Handler only when Tracing is the string "False"; with any other
        ' value no handler is set and the error leaves the method.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        'Subroutine Name: BindData2
        'Return Values: n/a
        'Parameters:
        'none
        'Description:  This binds data to the second datagrid.
        'Created On : 11/14/2005
        '11/15/2005 - Added sort order for KnowledgeBase items.
        '11/30/2005 - Corrected sort order for Task and ChangeWorkLog items.
        '12/01/2005 - Added code for getting data from EAModules

        'Declaration of all variables
        Dim c1, c2, c3, c4, EAType As String
        Dim EANameID, itemCount As Object
        Dim EASearchSort As String
        Dim ds As DataSet
        Dim obj As Object
        Dim SearchCriteria As String
        Dim col1 As ButtonColumn
        Dim col2, col3, col4 As BoundColumn


        ' With no stored clause nothing is bound: both labels are emptied and the grid is hidden.
        ' Once Search_Click has run, this key holds at least 1=1 or 1=2.
        If Not IsNothing(Session("IncidentAssociationSearchCriteria")) Then
            SearchCriteria = CStr(Session("IncidentAssociationSearchCriteria"))
        Else
            SearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            datagrid2.Dispose()      'clear out the datagrid since we aren't going to bind it
            datagrid2.Visible = False
            Exit Sub
        End If


        'getting the modulename from session

        If IsNothing(Session("IncidentAssociationSearchEAModule")) Then
            ' The module name lives in its own session key, which Search_Click does not set. Each
            ' failed permission check below removes it, and while it is absent every call hides
            ' the grid in this same way.
            SearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            datagrid2.Dispose()      'clear out the datagrid since we aren't going to bind it
            datagrid2.Visible = False
            Exit Sub
        End If
        'storing in a variable
        Dim maxrows = Session("MaxRows")
        ' EAType is tested against each module name below in turn. The branches are independent If
        ' blocks, each on a different name, so at most one runs. A name that matches none leaves
        ' EASearchSort unset.
        EAType = CStr(Session("IncidentAssociationSearchEAModule"))

        'Setting up column names for incident

        If EAType = "Incident" Then
            'Checking user permissions before binding the data for incident
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then

                ' Every module branch follows this pattern. A failed Read check puts a localized
                ' browser message box in ErrorMessage, drops the session module key and returns
                ' before EAGet, without rebinding the grid. The login ID has its single quotes
                ' doubled before it reaches CheckPermissions.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                ' With the key gone, the next BindData2 call on any postback stops at the
                ' missing-module check and hides the grid, until a module name is stored again.
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList            
            EASearchSort = EAType & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " IncidentID")
            ' Headers are looked up per language and must follow the aliases in the field list,
            ' because the grid places c1 over C1, c2 over C2 and so on.
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " ContactID")
            c4 = Application(Session("Language") & " Status")
            ' EANameID is the sort string passed to EAGet, here highest IncidentID first; each
            ' branch sets its own.
            EANameID = "IncidentID Desc"
            ' The stored clause is parenthesized before the ID condition is added, so an Or inside
            ' it cannot escape the And. E.g. Status='Open' Or Status='New' becomes (Status='Open'
            ' Or Status='New') And IncidentID > 0. Asset, Component, Change and Task add the same
            ' kind of condition on their own ID.
            SearchCriteria = "(" & SearchCriteria & ") And " & "IncidentID" & " > 0"
        End If
        'Setting up column names for problem
        If EAType = "Problem" Then
            'Checking user permissions before binding the data for problems
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ' Problem rows are gated on Read permission for the Incident module rather than a
                ' Problem permission; KnownError, KnowledgeBase, IncidentWorkLog and
                ' ProblemWorklog do the same.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ProblemID")
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " ContactID")
            c4 = Application(Session("Language") & " Status")
            ' No ID condition is appended for Problem, so the stored clause reaches EAGet as
            ' written.
            EANameID = "ProblemID Desc"
        End If
        'Setting up column names for KnownError
        If EAType = "KnownError" Then
            'Checking user permissions before binding the data for KnownErrors
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " KnownErrorID")
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " ContactID")
            c4 = Application(Session("Language") & " Status")
            ' KnownError rows are sorted highest KnownErrorID first, and no ID condition is added.
            EANameID = "KnownErrorID Desc"
        End If
        'Setting up column names for asset 
        If EAType = "Asset" Then

            'Checking user permissions before binding the data for asset
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ' Asset is checked against its own module name, as are Incident, Change, Contact,
                ' PurchaseOrder, WhiteBoard, KnownErrorWorklog, Survey and Project.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If

            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " AssetID")
            ' For Asset, C2 holds AssetName and C3 holds the Asset field, so the Asset Name header
            ' sits over AssetName and the Asset header over Asset.
            c2 = Application(Session("Language") & " Asset Name")
            c3 = Application(Session("Language") & " Asset")
            c4 = Application(Session("Language") & " Owner")
            EANameID = "AssetID Desc"
            ' AssetID > 0 is added after the parenthesized clause, as for Incident.
            SearchCriteria = "(" & SearchCriteria & ") And " & "AssetID" & " > 0"

        End If
        'Setting up column names for component 
        If EAType = "Component" Then

            'Checking user permissions before binding the data for component

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                ' Component is gated on the Asset module's Read permission, as is Software.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ComponentID")
            c2 = Application(Session("Language") & " Component")
            ' C3 is ComponentName, so its header is the localized Name, while C2 holds the
            ' Component field.
            c3 = Application(Session("Language") & " Name")
            c4 = Application(Session("Language") & " Status")
            EANameID = "ComponentID Desc"
            SearchCriteria = "(" & SearchCriteria & ") And " & "ComponentID" & " > 0"
        End If
        'Setting up columns for change
        If EAType = "Change" Then
            'Checking user permissions before binding the data for change
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ChangeID")
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " ContactID")
            c4 = Application(Session("Language") & " Status")
            EANameID = "ChangeID Desc"
            SearchCriteria = "(" & SearchCriteria & ") And " & "ChangeID" & " > 0"

        End If

        'Setting up column names for task
        If EAType = "Task" Then
            'Checking user permissions before binding the data for task
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                ' Task rows need Read permission on Change, as do TaskWorkLog and ChangeWorkLog.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " TaskID")
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " ContactID")
            c4 = Application(Session("Language") & " Status")
            EANameID = "TaskID Desc"
            SearchCriteria = "(" & SearchCriteria & ") And " & "TaskID" & " > 0"
        End If
        'Setting up column names for contact 
        If EAType = "Contact" Then

            'Checking user permissions before binding the data for contact
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            ' Contact's C1 is built as EAType & "_ID", i.e. Contact_ID, a separate field from
            ' ContactID, which fills C2. The grid's key and button column therefore carry
            ' Contact_ID, while sorting is by ContactID ascending.
            c2 = Application(Session("Language") & " ContactID")
            c3 = Application(Session("Language") & " Firstname")
            c4 = Application(Session("Language") & " LastName")
            EANameID = "ContactID Asc"
        End If
        'Setting up column names for company 
        If EAType = "Company" Then

            'Checking user permissions before binding the data for company
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ' Company, Site, BusinessUnit, Organization and Department all require Read
                ' permission on the Contact module.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " CompanyName")
            c3 = Application(Session("Language") & " City")
            c4 = Application(Session("Language") & " State")
            ' Company rows are sorted alphabetically by CompanyName rather than by ID.
            EANameID = "CompanyName Asc"
        End If
        'Setting up column names for purchase orders
        If EAType = "PurchaseOrder" Then
            'Checking user permissions before binding the data for purchase orders
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " PurchaseOrder")
            c3 = Application(Session("Language") & " Status")
            c4 = Application(Session("Language") & " Supplier")


            ' PurchaseOrder rows are sorted descending by the PurchaseOrder field, not by
            ' PurchaseOrderID, which is still C1 and the grid key.
            EANameID = "PurchaseOrder Desc"
        End If
        'Setting up column names for kb 
        If EAType = "KnowledgeBase" Then
            'Checking user permissions before binding the data for kb
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Knowledgebase Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            ' KnowledgeBase's field list is written out with KB-prefixed names instead of being
            ' built from EAType, so C1 is KBID and KBDescription fills C4.
            c2 = Application(Session("Language") & " Summary")
            c3 = Application(Session("Language") & " Status")
            c4 = Application(Session("Language") & " Description")
            EANameID = "KBID Desc"
        End If

        'Setting up column names for whiteboard 
        If EAType = "WhiteBoard" Then

            'Checking user permissions before binding the data for whiteboard
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            ' WhiteBoard's C2 is PostingDate, bound without a format string, so it shows the
            ' value's default text.
            c2 = Application(Session("Language") & " Posting Date")
            c3 = Application(Session("Language") & " Status")
            c4 = Application(Session("Language") & " Message")
            EANameID = "WhiteBoardID Desc"
        End If
        'Setting up column names for SLA 
        If EAType = "SLA" Then
            'creating EASearchFieldList
            EASearchSort = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            ' The SLA branch binds without calling CheckPermissions; its C3 shows the Enabled
            ' field and C4 the EAModule field.
            c2 = Application(Session("Language") & " SLAName")
            c3 = Application(Session("Language") & " Enabled")
            c4 = Application(Session("Language") & " SLA Module")
            EANameID = "SLAID Asc"
        End If
        'Setting up column names for incidentworklog 
        If EAType = "IncidentWorkLog" Then
            'Checking user permissions before binding the data for incident
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            ' The worklog branches share the layout ID, WorkLogDate, Agent, Comments; only the ID
            ' field, the sort and the permission module differ.
            c2 = Application(Session("Language") & " Worklog Date")
            c3 = Application(Session("Language") & " Agent")
            c4 = Application(Session("Language") & " Comments")
            EANameID = "WorkLogID Desc"
        End If
        'Setting up column names for TaskWorkLog 
        If EAType = "TaskWorkLog" Then
            'Checking user permissions before binding the data for task
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Worklog Date")
            c3 = Application(Session("Language") & " Agent")
            c4 = Application(Session("Language") & " Comments")
            EANameID = "TaskWorkLogID Desc"
        End If
        'Setting up column names for ChangeWorkLog 
        If EAType = "ChangeWorkLog" Then
            'Checking user permissions before binding the data for change
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " WorkLogDate")
            c3 = Application(Session("Language") & " Agent")
            c4 = Application(Session("Language") & " Comments")
            EANameID = "ChangeWorkLogID Desc"
        End If
        'Setting up column names for ProblemWorklog 
        If EAType = "ProblemWorklog" Then
            'Checking user permissions before binding the data for incident
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " WorkLogDate")
            c3 = Application(Session("Language") & " Agent")
            c4 = Application(Session("Language") & " Comments")
            ' Worklog rows of every kind are listed highest worklog ID first.
            EANameID = "ProblemWorklogID Desc"
        End If
        'Setting up column names for KnownErrorworklog 
        If EAType = "KnownErrorWorklog" Then
            'Checking user permissions before binding the data for KnownErrors
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ' KnownErrorWorklog is checked against its own name rather than against Incident.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " WorkLogDate")
            c3 = Application(Session("Language") & " Agent")
            c4 = Application(Session("Language") & " Comments")
            EANameID = "KnownErrorWorklogID Desc"
        End If
        'Setting up column names for survey
        If EAType = "Survey" Then
            'Checking user permissions before binding the data
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAType) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " SurveyName")
            c3 = Application(Session("Language") & " Status")
            c4 = Application(Session("Language") & " Module")
            ' Survey rows are sorted by SurveyID ascending, lowest first.
            EANameID = "SurveyID Asc"
        End If
        'Setting up column names for site
        If EAType = "Site" Then
            'Checking user permissions before binding the data
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Parent Company")
            c4 = Application(Session("Language") & " BusinessUnitName")
            ' Site rows are sorted by SiteName; C3 and C4 show the parent CompanyName and
            ' BusinessUnitName.
            EANameID = "SiteName Asc"
        End If

        ' BusinessUnit follows the Site pattern: Contact permission, sorting by its own name
        ' ascending, and CompanyName as the Parent Company column, with StreetAddress in C4.
        If EAType = "BusinessUnit" Then

            'Checking user permissions before binding the data
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Parent Company")
            c4 = Application(Session("Language") & " Street Address")

            EANameID = "BusinessUnitName Asc"
        End If
        ' Organization uses the same layout, with its own name in C2 and both parents in C3 and
        ' C4.
        If EAType = "Organization" Then

            'Checking user permissions before binding the data
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Parent Company")
            c4 = Application(Session("Language") & " BusinessUnitName")

            EANameID = "OrganizationName Asc"
        End If

        ' Department shows BusinessUnitName in C4 under the header Parent Business Unit.
        If EAType = "Department" Then

            'Checking user permissions before binding the data

            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Parent Company")
            c4 = Application(Session("Language") & " Parent Business Unit")

            EANameID = "DepartmentName Asc"
        End If
        'Setting up column names for projects
        If EAType = "Project" Then

            'Checking user permissions before binding the data
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Project Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Type")
            c4 = Application(Session("Language") & " Status")

            ' Project rows are sorted by ProjectName ascending.
            EANameID = "ProjectName Asc"
        End If
        'Setting up column names for software 
        If EAType = "Software" Then
            'Checking user permissions before binding the data for Software
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("IncidentAssociationSearchEAModule")
                Exit Sub
            End If
            'creating EASearchFieldList
            EASearchSort = EAType & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            'creating EASearchDisplayHeader 
            c1 = Application(Session("Language") & " ID")
            c2 = Application(Session("Language") & " Name")
            c3 = Application(Session("Language") & " Description")
            c4 = Application(Session("Language") & " Publisher")
            ' Software rows are sorted by SoftwareName, and Description fills C3.
            EANameID = "SoftwareName Asc"
        End If

        ' When no branch matched, EASearchSort is still Nothing, which VB's = treats as equal to
        ' an empty string. The method then returns without querying and leaves the grid, labels
        ' and highlight untouched.
        If EASearchSort = "" Then
            Exit Sub
        End If

        ' A non-zero Length converts to True, so binding proceeds for any non-blank module name.
        If Trim(EAType).Length Then

            'creating the ea object to perform data functions
            obj = CreateObject("BizClass.NET")
            'populating the record set object (ds) with the EAs
            ds = obj.EAGet(EAType, EASearchSort, SearchCriteria, Session("MaxRows"), EANameID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            'start setting the datagrid attributes
            datagrid2.Columns.Clear()
            ' DataKeyField C1 makes each item's key the module ID from the field list, e.g.
            ' IncidentID for Incident or Contact_ID for Contact.
            datagrid2.DataKeyField = "C1"

            ' The column set is cleared and rebuilt on each call because the columns depend on the
            ' module; adding without clearing would append another four columns every time. Only
            ' the first column is a ButtonColumn, and its item commands carry the name C1_Click.
            col1 = New ButtonColumn
            col1.HeaderText = c1
            col1.DataTextField = "C1"
            col1.CommandName = "C1_Click"
            col1.ItemStyle.ForeColor = Color.Blue
            datagrid2.Columns.Add(col1)

            col2 = New BoundColumn
            col2.HeaderText = c2
            col2.DataField = "C2"
            datagrid2.Columns.Add(col2)

            col3 = New BoundColumn
            col3.HeaderText = c3
            col3.DataField = "C3"
            datagrid2.Columns.Add(col3)

            col4 = New BoundColumn
            col4.HeaderText = c4
            col4.DataField = "C4"
            datagrid2.Columns.Add(col4)

            ' The first table of the EAGet result is the grid's data source.
            datagrid2.DataSource = ds.Tables(0)
            ' The page index from session is set before DataBind so that the bound items are that
            ' page's rows; Search_Click stores 0 for each new search.
            If Not IsNothing(Session("IncidentAssociationsDatagrid2PageIndex")) Then
                datagrid2.CurrentPageIndex = CInt(Session("IncidentAssociationsDatagrid2PageIndex"))
            End If
            datagrid2.DataBind()
            ' itemCount counts every row EAGet returned, not just the rows on this page, and
            ' becomes the total shown after Of.
            itemCount = ds.Tables(0).Rows.Count

            ' Items.Count covers only the current page's items; zero hides both the grid and the
            ' page label.
            If datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                datagrid2.Visible = False

                ' A stored clause beginning with 1=2 is what Search_Click writes after invalid
                ' criteria, so the count label stays blank instead of reporting No Search Results.
                If Microsoft.VisualBasic.Left(Session("IncidentAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application(Session("Language") & " No Search Results")
                    NumFoundLabel2.ForeColor = Color.White
                End If

            Else
                ' Example: CurrentPageIndex 2 of 5 pages gives Viewing Page 3 Of 5. Because +
                ' binds tighter than &, the index is incremented before it is joined into the
                ' text.
                PageLabel2.Text = Application(Session("Language") & " Viewing Page") & " " & datagrid2.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = Color.White

                datagrid2.Visible = True
                Dim StartRecord As Integer
                Dim EndRecord As Integer

                ' The numbering uses a fixed page size of 20. Page index 2 gives (3 × 20) − 19 =
                ' 41, and with 7 items on that page EndRecord is 41 + 7 − 1 = 47, shown as
                ' Displaying 41-47 Of 47.
                StartRecord = ((datagrid2.CurrentPageIndex + 1) * 20) - 19
                EndRecord = StartRecord + datagrid2.Items.Count - 1

                NumFoundLabel2.Text = Application(Session("Language") & " Displaying") & " " & StartRecord & "-" & EndRecord & " " & Application(Session("Language") & " Of") & " " & itemCount
                NumFoundLabel2.ForeColor = Color.White

            End If

            ' The DataSet is released once the grid has been bound and the labels filled.
            ds.Dispose()
            obj = Nothing

        End If

        ' The highlight is restored even after an empty or hidden result. The stored value is an
        ' item index within the current page, and the colors are applied only when SelectedItem is
        ' not Nothing. Search_Click removes this key so a new search starts unhighlighted.
        If Not IsNothing(Session("IncidentHighlightedModuleAssociationID")) Then
            datagrid2.SelectedIndex = CInt(Session("IncidentHighlightedModuleAssociationID"))
            If Not IsNothing(datagrid2.SelectedItem) Then
                datagrid2.SelectedItem.BackColor = Color.Gray
                datagrid2.SelectedItem.ForeColor = Color.White
            End If
        End If
        Exit Sub

Err_Handler:
        ' Double quotes in the error text become single quotes and CR-LF pairs become spaces, so
        ' the text stays inside one VBScript string literal on a single line. This message uses
        ' vbCritical and is not localized.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

End Class
