Imports System.Web.UI.WebControls

Partial Public Class ProjectWorklog
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Prepares the worklog page on each request: it fills the dropdowns, restores saved input,
    ''' binds the grid, marks the selected worklog, reloads a locked worklog from the database on a
    ''' first request, and sets the related-module tab labels from row counts.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Contact logins, LDAP contacts included, are sent to their console page, so only agent
        ' logins go on to set up the worklog form.
        If Session("LoginType") = "Contact" or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect (Session("ConsolePage"))
        End If
        ' The message label is emptied on each request, so a MsgBox script written by an earlier
        ' postback is not sent again.
        ErrorMessage.Text = ""


        ' An unset or zero LCID leaves the session culture as it is; any other value sets the
        ' locale used for formatting on this request.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If
        ' Both stay Nothing unless their session keys exist, and the grid binding and the worklog
        ' reload below test for exactly that.
        Dim ProjectID, SelectedWorklogID
        Session.Remove("WorklogTimeEntryRedirect")
        'Populate the Rate Dropdown
        If Rate.Items.Count <1 Then
            ' The two rates are added only while the list is empty, so a postback that keeps its
            ' items does not add them twice.
            Rate.Items.Add("Standard Rate")
            Rate.Items.Add("Overtime Rate")
        End If
        ' Desc is only the default; ReverseWorklogOrder_Click switches the stored value between
        ' Desc and Asc.
        If IsNothing(Session("WorklogOrder")) Then
            Session.Add ("WorklogOrder","Desc")
        End If    
        'Display the label for the page
        WorklogLabel.Text = Application(Session("Language") & " Worklogs for Project")  & " " & Session("ProjectName")
        ' This one recordset variable is reused for the resource, version and worklog queries in
        ' this method.
        Dim PR As ADODB.Recordset
        PR = New ADODB.Recordset
        ' The resource list is filled once, with a blank first entry and then the distinct agents
        ' of the two groups whose IDs are held in the session.
        If Resource.Items.Count <1 Then
            Resource.Items.Add("")
            Dim Biz
            Biz = CreateObject("BeldaLia.biz")
            PR = Biz.EASelect("Select Distinct AgentID from GroupMembers where GroupID = " & Session("RecordLockProjectPlayersID") & " or GroupID = " & Session("RecordLockSteeringCommitteeID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not PR.EOF then
                PR.MoveFirst
                While Not PR.EOF    
                    ' Rows with a null AgentID are skipped, so every added item has text.
                    if not IsDBNull (PR("AgentID").Value) Then
                        Resource.items.Add(New ListItem (PR("AgentID").Value))
                    End if
                    PR.MoveNext         
                End While
            End If
            PR.Close
            Biz = Nothing
        End If
        ' The product comes from the project on every request and may later be replaced by the
        ' product stored in the selected worklog.
        Tier1.Text = Session ("ProjectTier1")
        Dim params (4)
        ' Versions are fetched only on the first request; on postbacks the list is not rebuilt
        ' here.
        If not IsNothing(Tier1.Text) And Me.Page.IsPostBack  = False Then
            ' Single quotes are doubled because the product is used inside a quoted SQL literal.
            Dim ProjTier1 As String = Replace( Tier1.Text,"'","''")
            Tier2.Items.Clear
            Tier2.items.Add (" ")
            Dim BizClass
            BizClass = CreateObject("BeldaLia.biz")
            PR = BizClass.getVersionList("Project",ProjTier1,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If not PR.EOF then PR.MoveFirst
            While not PR.EOF
                if not IsDBNull (PR("Version").Value) Then
                    Tier2.items.Add (PR("Version").Value)
                End if
                PR.MoveNext
            End While
            PR.Close
            BizClass = Nothing
        End if
        ' Tier3 and Tier4 must hold at least one item, because later code selects index 0 and
        ' renames that item to show a stored value.
        If Tier3.Items.Count <1 Then
            Tier3.Items.Add("")
        End If
        If Tier4.Items.Count <1 Then
            Tier4.Items.Add("")
        End If
        'Make sure a record is locked
        If Not IsNothing(Session("RecordLockProjectID")) Then
            ProjectID = Session("RecordLockProjectID")
        end If
        If Not IsNothing(Session("RecordLockProjectWorklogID")) Then
            SelectedWorklogID = Session("RecordLockProjectWorklogID")
        end If

        'Translate the labels into Session("Language")
        If Not Session("Language") = "English" and Not Me.Page.IsPostBack Then
            ' Labels are translated only on the first request, and only for a language other than
            ' English.
            Translate	
        End If

        'Populate the dirty data, but only if this is a fresh page, not a callback 
        If Me.Page.IsPostBack = False Then
            ' Input that was saved to the session before leaving the page is put back into the
            ' controls.
            RestoreDirtyData()
        End If

        'Check the license

        If ProjectID=-1 Then
            ' A project lock ID of -1 ends the load here with the expired-license message, so no
            ' grid binding, selection or tab counts are set up.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions at 800-555-0100 or 800-555-0199 or visit our web site at http://www.vendor.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>" 
            Exit Sub
        End If

        If Not IsNothing(Session("ProjectWorklogSelectionPageIndex")) then
            ' The stored grid page is applied before BindData, so the grid binds the page that was
            ' shown before.
            DataGrid1.CurrentPageIndex = Session("ProjectWorklogSelectionPageIndex")
        End If

        ' Verify that a project is selected
        If Not ProjectID Is Nothing Then
            ' The grid is bound only when a project is locked; without one it stays empty.
            BindData
        End If

        'Change the background of the selected Worklog
        If Not IsNothing(Session("HighlightedProjectWorklog")) Then
            ' The stored value is a row index on the current grid page, and it must be set after
            ' BindData so that SelectedItem exists.
            DataGrid1.SelectedIndex = Session("HighlightedProjectWorklog")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            AddWorklog.Text = Application(Session("Language") & " Modify")
        Else
            ' With no highlighted row there is nothing to delete, so only Clear stays usable.
            ClearWorklog.Enabled = True
            DeleteWorklog.Enabled = False   
        End if
        'manage when a row is already selected on the datagrid
        If Not IsNothing(Session("RecordLockProjectWorklogID")) and Me.Page.IsPostBack = False Then
            ' On a first request with a locked worklog, the form is first filled from the copies
            ' saved in the session when the row was highlighted.
            WorklogID.Text = Session("RecordLockProjectWorklogID")
            'the following lines would do almost the same thing as the select index above
            DeleteWorklog.Enabled = True   
            DeleteWorklog.Text = Application(Session("Language") & " Delete")
            WorklogEntry.Text = Session("HighlightedProjectWorklogEntry")
            WorklogDate.Text = Session("HighlightedProjectWorklogDate")
            WorklogDuration.Text = Session("HighlightedProjectWorklogDuration")
            AddWorklog.Text = Application(Session("Language") & " Modify")
        End if

        ' Check if project is locked by another user or due to it's state
        If Not IsNothing(Session("ProjectLocked")) AndAlso Session("ProjectLocked") = "True" Then
            ' A locked project makes the form read-only, while Clear stays enabled so the fields
            ' can still be emptied.
            WorklogEntry.enabled = False
            AddWorklog.enabled = False
            DeleteWorklog.enabled = False  
            ClearWorklog.enabled = True  
            WorklogDate.enabled = False
            WorklogDuration.enabled = false
        End if
        'populate the dirty data only if this is not a post back

        If Me.Page.IsPostBack = False Then
            ' Running after the highlighted values are set, this lets unsaved input that was kept
            ' in the session take their place.
            RestoreDirtyData
        End If

        ' On a first request with both IDs set, the stored worklog row is read, and its non-null
        ' columns replace the values set above, restored input included.
        If Not ProjectID Is Nothing And Not SelectedWorklogID Is Nothing And Me.Page.IsPostBack = False Then
        
            Dim Biz
            ' For example, project 12 and worklog 40 give the filter "ProjectID = 12 And
            ' ProjectWorkLogID = 40".
            Dim WorklogFilter As String = "ProjectID = " & ProjectID & " And ProjectWorkLogID = " & SelectedWorklogID
        
            Biz = CreateObject("BeldaLia.biz")
            ' At most 200 rows are asked for, ordered by worklog ID, but only the first row is
            ' read.
            PR = Biz.EAGet("ProjectWorklog", "*", WorklogFilter, 200,"ProjectWorkLogID",Session("LoginType"),Session("LoginID"), Session.SessionID)
            If Not PR.EOF Then
                WorklogID.Text = SelectedWorklogID
                If Not IsDBNull(PR("Agent").value) Then
                    ' If the stored agent matches an item, that item is selected; otherwise the
                    ' first item is renamed to show it. For example, an agent X who is not in the
                    ' list makes item 0 read X.
                    Dim AgentItem As ListItem = Resource.Items.FindByText(PR("Agent").value)
                    If AgentItem Is Nothing Then
                        Resource.SelectedIndex = 0
                        Resource.SelectedItem.Text = PR("Agent").value
                    Else
                        Resource.SelectedIndex = Resource.Items.IndexOf(AgentItem)
                    End If
                End If
                If Not IsDBNull(PR("Rate").value) Then
                    Dim RateItem As ListItem = Rate.Items.FindByText(PR("Rate").value)
                    If RateItem Is Nothing Then
                        Rate.SelectedIndex = 0
                        Rate.SelectedItem.Text = PR("Rate").value
                    Else
                        Rate.SelectedIndex = Rate.Items.IndexOf(RateItem)
                    End If
                End If            
                ' The version, platform and database are shown by renaming the first item rather
                ' than searching for them, since those lists may not yet contain the stored value.
                If Not IsDBNull(PR("Tier2").value) Then
                    If Tier2.Items.Count < 1 Then
                        Tier2.Items.Add(" ")
                    End If   
                    Tier2.SelectedIndex = 0
                    Tier2.SelectedItem.Text = PR("Tier2").value
                End If
                If Not IsDBNull(PR("Tier3").value) Then
                    If Tier3.Items.Count < 1 Then
                        Tier3.Items.Add(" ")
                    End If   
                    Tier3.SelectedIndex = 0
                    Tier3.SelectedItem.Text = PR("Tier3").value
                End If
                If Not IsDBNull(PR("Tier4").value) Then 
                    If Tier4.Items.Count < 1 Then
                        Tier4.Items.Add(" ")
                    End If 
                    Tier4.SelectedIndex = 0
                    Tier4.SelectedItem.Text = PR("Tier4").value
                End If
                If Not IsDBNull(PR("WorklogDate").value) Then
                    WorklogDate.Text = PR("WorklogDate").value
                End If
                If Not IsDBNull(PR("HoursWorked").value) Then
                    WorklogDuration.Text = PR("HoursWorked").value
                End If
                If Not IsDBNull(PR("Comments").value) Then
                    WorklogEntry.Text = PR("Comments").value
                End If
                If Not IsDBNull(PR("Tier1").value) Then
                    ' The worklog's own product takes the place of the one copied from the
                    ' project.
                    Tier1.Text = PR("Tier1").value
                End If
            End If
            PR.Close

        End If

        ' Code for the ToolTip
        If Me.Page.IsPostBack = False Then 
            ' Tooltips are loaded only on the first request.
            LoadToolTips()
        End If
        ' Code to make the tabs work
        If  Not IsNothing(Session("RecordLockProjectID")) AndAlso IsNumeric(Session("RecordLockProjectID")) Then
            Dim MyDataSet As DataSet
            MyDataSet = New DataSet
            ' WorkLogs
            Dim Biz
            Biz = CreateObject("BizClass.NET")
            ' Each count query asks for at most 999 rows, so a tab never shows more than 999. For
            ' example, 1 row gives "1  Worklog" and 3 rows give "3  Worklogs".
            MyDataSet = Biz.EAGet("ProjectWorkLog", "ProjectID","ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Worklog.ForeColor = System.Drawing.Color.DarkBlue
            Worklog.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Worklog.Text = MyDataSet.Tables(0).Rows.Count & "  Worklog"
            Else 
                Worklog.Text = MyDataSet.Tables(0).Rows.Count & "  Worklogs"
            End if
            End if
            mydataset.Dispose()
            Biz = Nothing
            ' Resources
            Biz = CreateObject("BizClass.NET")
            MyDataSet = Biz.EAGet("ProjectResource", "ProjectResourceID","ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Resources.ForeColor = System.Drawing.Color.DarkBlue
            Resources.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Resources.Text = MyDataSet.Tables(0).Rows.Count & "  Resource"
            Else 
                Resources.Text = MyDataSet.Tables(0).Rows.Count & "  Resources"
            End if
            End if
            mydataset.Dispose()
            Biz = Nothing
            ' Phases
            Biz = CreateObject("BizClass.NET")
            MyDataSet = Biz.EAGet("ProjectPhase", "ProjectPhaseID","ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Phases.ForeColor = System.Drawing.Color.DarkBlue
            Phases.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Phases.Text = MyDataSet.Tables(0).Rows.Count & "  Phase"
            Else 
                Phases.Text = MyDataSet.Tables(0).Rows.Count & "  Phases"
            End if
            End if
            mydataset.Dispose()
            Biz = Nothing
            ' Items
            Biz = CreateObject("BizClass.NET")
            MyDataSet = Biz.EAGet("ProjectItem", "ProjectItemID","ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Items.ForeColor = System.Drawing.Color.DarkBlue
            Items.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Items.Text = MyDataSet.Tables(0).Rows.Count & "  Item"
            Else 
                Items.Text = MyDataSet.Tables(0).Rows.Count & "  Items"
            End if
            End if
            mydataset.Dispose
            Biz = Nothing
            'Attachments
            Biz = CreateObject("BizClass.NET")
            ' Attachments are counted by module name and project ID, because the attachment table
            ' serves several modules.
            MyDataSet = Biz.EAGet("Attachments", "EAModuleID","EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Attachments.ForeColor = System.Drawing.Color.DarkBlue
            Attachments.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Attachments.Text = MyDataSet.Tables(0).Rows.Count & "  Attachment"
            Else 
                Attachments.Text = MyDataSet.Tables(0).Rows.Count & "  Attachments"
            End if
            End if
            mydataset.Dispose()
            Biz = Nothing
            ' Associations
            Biz = CreateObject("BizClass.NET")
            ' Associations are counted in both directions, whether this project is the source or
            ' the associated side.
            MyDataSet = Biz.EAGet("Association", "AssociationID","(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Associations.ForeColor = System.Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Associations.Text = MyDataSet.Tables(0).Rows.Count & "  Association"
            Else 
                Associations.Text = MyDataSet.Tables(0).Rows.Count & "  Associations"
            End if
            End if
            mydataset.Dispose
            Biz = Nothing
            ' Dependecies
            Biz = CreateObject("BizClass.NET")
            MyDataSet = Biz.EAGet("Dependency", "DependencyID","EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc" ,Session("LoginType"),Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.count > 0 then
            Dependencies.ForeColor = System.Drawing.Color.DarkBlue
            Dependencies.Font.Bold = True
            If Mydataset.Tables(0).Rows.Count = 1 then
                Dependencies.Text = MyDataSet.Tables(0).Rows.Count & "  Dependency"
            Else 
                Dependencies.Text = MyDataSet.Tables(0).Rows.Count & "  Dependencies"
            End if
            End if
            mydataset.Dispose()
            Biz = Nothing
        End if
' While tracing is off, an error anywhere above jumps here and the rest of the load is skipped
' without a message.
PageError:
    End Sub 

End Class
