Imports ADODB
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Partial Class ProjectItems
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Adds the chosen resource to the loaded project item, then rebuilds both resource dropdowns
    ''' from the database so the page shows the saved assignment. The permission check uses the
    ''' Create right on the Project module.
    ''' </summary>
    Private Sub AddResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddResource.Click
        ' Errors jump to the label at the end only when the session's Tracing value is exactly
        ' "False"; for any other value they propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Response.Redirect ends the request, so nothing below runs for an expired session.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' The login ID has its single quotes doubled before it is passed to the permission check.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Project") = False Then
            ' Messages are sent to the browser as a VBScript MsgBox. The text comes from
            ' application state under a key made of the session language, a space and the English
            ' phrase.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to add a Project Item Resource.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'create local variables
        Dim values(255) As Object, Results As New ADODB.Recordset
        'get values from form
        If Trim(DBID.Text) = "" Then
            ' DBID holds the ID of the project item currently loaded, and blank means no item is
            ' selected.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Project Item to add the Resource to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' SelectedItem is Nothing when the dropdown has no items, so this test must come before
        ' the Text check below.
        If IsNothing(SelectResource.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Resource to add to this Project Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The dropdown's first entry is a single space, which trims to empty and so counts as no
        ' selection.
        If Trim(SelectResource.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Resource to add to this Project Item.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each values entry is a "Column = value" fragment for the save call. Val turns
        ' non-numeric text into 0.
        values(0) = "ProjectItemID = " & Val(DBID.Text)
        ' The resource name is quoted with its single quotes doubled, so O'Neil becomes 'O''Neil'.
        values(1) = "AgentID = '" & Replace(SelectResource.SelectedItem.Text, "'", "''") & "'"
        'add project id
        values(2) = "ProjectID = " & Session("RecordLockProjectID")
        Dim AgentID As String = Session("LoginID")
        Dim updateValues As Object, objSave As Object

        'save the project item resource
        objSave = CreateObject("EasyAccess.biz")
        ' Inserts a ProjectItemResource row keyed by ProjectItemResourceID. The login type, login
        ' ID and session ID are passed along.
        updateValues = objSave.EASave("ProjectItemResource", "ProjectItemResourceID", values, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objSave = Nothing

        'reset dropdown to blank	
        SelectResource.Items.Clear()
        ' Restores the single-space blank entry at index 0, which the checks above treat as no
        ' selection.
        SelectResource.Items.Add(" ")
        'add all agents besides the one just added
        Dim objService As Object = CreateObject("EasyAccess.biz")

        ' Lists the project's resources whose names are not yet assigned to any item of this
        ' project, sorted by name, with up to 9999 rows. The subquery filters by project, not by
        ' this item, so a resource on another item of the same project is also left out.
        Results = objService.EAGet("ProjectResource", "ResourceName as AgentID", "ProjectID = " & Session("RecordLockProjectID") & " and ResourceName Not in (Select AgentID from ProjectItemResource where ProjectID = " & Session("RecordLockProjectID") & " )", 9999, "ResourceName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Results.EOF Then
            Results.MoveFirst()
            Do While Not Results.EOF
                If Not IsDBNull(Results.Fields("AgentID").Value) Then
                    SelectResource.Items.Add(New System.Web.UI.WebControls.ListItem(Results.Fields("AgentID").Value, Results.Fields("AgentID").Value))
                End If
                Results.MoveNext()
            Loop
            ' A count of 2 means the blank entry plus one remaining resource, so that resource is
            ' preselected.
            If SelectResource.Items.Count = 2 Then SelectResource.SelectedIndex = 1
        End If
        Results.Close()
        objService = Nothing

        ' Rebuilds the list of resources already attached to this item, again starting with a
        ' blank entry.
        ItemResources.Items.Clear()
        ItemResources.Items.Add(" ")
        'get AR items again
        objService = CreateObject("EasyAccess.biz")
        ' Fetches the AgentID of every resource row for this item, sorted by agent, with up to
        ' 99999 rows.
        Results = objService.EAGet("ProjectItemResource", "AgentID", "ProjectItemID = " & Val(DBID.Text), 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Results.EOF Then
            Do While Not Results.EOF
                ' Unlike the loop above, this loop does not test for null AgentID values.
                ItemResources.Items.Add(New System.Web.UI.WebControls.ListItem(Results.Fields("AgentID").Value))
                Results.MoveNext
            Loop
        End If
        Results.Close()
        objService = Nothing

' Both normal completion and a trapped error reach this label. Nothing runs after it, so a trapped
' error leaves the page without any message.
ErrorHandler:    
    End Sub
    ''' <summary>
    ''' Saves pending edits before leaving for the project console, because Response.Redirect ends
    ''' the request.
    ''' </summary>
    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'perform validation
        SaveDirtyData()

        'show project console
        Response.Redirect("ProjectConsole.aspx")

ErrorHandler:    
    End Sub
    ''' <summary>
    ''' Hands the clearing to bizClass. When Tracing is "False", any error is dropped at the label.
    ''' </summary>
    Public Sub ClearIncidentDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objbizClass As New bizClass
        objbizClass.ClearIncidentDirtyData()
        objbizClass = Nothing

ErrorHandler:    
    End Sub
    ''' <summary>
    ''' Same as the incident version, for problem data.
    ''' </summary>
    Public Sub ClearProblemDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objbizClass As New bizClass
        objbizClass.ClearProblemDirtyData()
        objbizClass = Nothing

ErrorHandler:    
    End Sub
    ''' <summary>
    ''' Same as the incident version, for known-error data.
    ''' </summary>
    Public Sub ClearKnownErrorDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objbizClass As New bizClass
        objbizClass.ClearKnownErrorDirtyData()
        objbizClass = Nothing

ErrorHandler:    
    End Sub


    ''' <summary>
    ''' Follows the same save-then-redirect pattern as the console button and goes to the
    ''' dependencies page.
    ''' </summary>
    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'perform validation
        SaveDirtyData()

        'show project dependencies
        Response.Redirect("ProjectDependencies.aspx")

ErrorHandler:    
    End Sub

    ''' <summary>
    ''' First click of a two-step delete. It disables Delete and enables Yes and No, and nothing is
    ''' removed until Yes is clicked. No permission or selection check happens here.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click
        Delete.Text = Application.Item(Session("Language") & " Are you sure?")
        Delete.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    ''' <summary>
    ''' Cancels the pending delete and restores the localized Delete caption.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        Delete.Text = Application.Item(Session("Language") & " Delete")
        Delete.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes the loaded project item and then its categorization row. Both use numeric IDs read
    ''' from text fields, and a blank field gives Val 0.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'delete project item 
        Dim updateValues As Object
        Dim objService As Object = CreateObject("EasyAccess.biz")

        updateValues = objService.EADelete("ProjectItem", "ProjectItemID = " & Val(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objService = Nothing

        'delete corresponding categorization
        objService = CreateObject("EasyAccess.biz")
        ' The categorization ID is read from its own field, which is separate from DBID.
        updateValues = objService.EADelete("Categorizations", "CategorizationID = " & Val(ProjectItemCategorizationID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objService = Nothing

        'reset page	
        Delete.Text = Application.Item(Session("Language") & " Delete")
        ' Delete stays disabled until another item is loaded.
        Delete.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        ClearItem()

ErrorHandler:    
    End Sub

    ''' <summary>
    ''' Writes the session keys the Company page reads, then saves pending edits and redirects.
    ''' </summary>
    Private Sub ViewCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewCompany.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'pass record to be edited
        If Trim(Company.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            ' Builds a partial match, so "Acme" becomes CompanyName Like '%Acme%'.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Company.SelectedItem.Text, "'", "''") & "%'")
        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        ' Clears the highlight and the page index, so the company list opens unhighlighted on page
        ' 1.
        Session.Remove("HighlightedCompanyDatagridID")
        'always reset search to page 1
        Session.Remove("CompanyPageIndex")
        'this is NOT the inital load of the page
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        'perform validation
        SaveDirtyData()
        ' Response.Redirect ends the request by raising ThreadAbortException. The handler below
        ' ignores that exception, so a normal redirect shows no error.
        Response.Redirect("Company.aspx")

ErrorHandler:    
        ' Doubles the quotes and replaces CR and LF with spaces, so the error text fits inside one
        ' VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Works like the company view but also looks up the business unit's ID by exact name and
    ''' stores it as the record lock.
    ''' </summary>
    Private Sub ViewBusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Results As New ADODB.Recordset, BusinessUnitID As Long, objService As Object

        'pass record to be edited
        If Me.BusinessUnit.SelectedItem.Text <> " " Then
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

            Dim BusinessUnitName As String
            BusinessUnitName = Me.BusinessUnit.SelectedItem.Text
            'find BusinessUnit ID
            objService = CreateObject("EasyAccess.biz")
            ' Looks up the unit by exact name. If several units share the name, the first in name
            ' order is used.
            Results = objService.EAGet("BusinessUnit", "BusinessUnitID", "BusinessUnitName = '" & Replace(BusinessUnitName, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no match, the earlier RecordLockBusinessUnitID stays in the session.
            If Not Results.EOF Then
                Results.MoveFirst
                BusinessUnitID = Results.Fields("BusinessUnitID").Value
                'put BusinessUnitID in Recordlock field in case we change tabs
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
            End If
            Results.Close()
            objService = Nothing
        Else
            ' A blank choice clears both the search criteria and the record lock.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Remove("RecordLockBusinessUnitID")
        End If
        'this is NOT the inital load of the page
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)

        'perform validation
        SaveDirtyData()
        Response.Redirect("BusinessUnit.aspx")

ErrorHandler:    
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the business unit view, for sites.
    ''' </summary>
    Private Sub ViewSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSite.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Results As New ADODB.Recordset, SiteID As Long, objService As Object

        'pass record to be edited
        If Me.SiteDropDown.SelectedItem.Text <> " " Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(Me.SiteDropDown.SelectedItem.Text, "'", "''") & "%'")

            Dim SiteName As String
            SiteName = Me.SiteDropDown.SelectedItem.Text
            'find site ID
            objService = CreateObject("EasyAccess.biz")
            ' Looks up the site by exact name. If several sites share the name, the first in name
            ' order is used.
            Results = objService.EAGet("Site", "SiteID", "SiteName = '" & Replace(SiteName, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no match, the earlier RecordLockSiteID stays in the session.
            If Not Results.EOF Then
                Results.MoveFirst
                SiteID = Results.Fields("SiteID").Value
                'put SiteID in Recordlock field in case we change tabs
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", SiteID)
            End If
            Results.Close()
            objService = Nothing
        Else
            ' A blank choice clears both the search criteria and the site record lock.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If
        'this is NOT the inital load of the page
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

        'perform validation
        SaveDirtyData()
        Response.Redirect("Site.aspx")

ErrorHandler:    
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

 End Class
