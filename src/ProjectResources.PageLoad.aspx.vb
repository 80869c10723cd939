' Prepares the project resources page on each request. It first sends contacts and expired
' sessions elsewhere and sets the session locale. It then looks up the locked project to title the
' page and to cache two of its IDs in session, and fills every empty dropdown from the business
' objects. Next it binds three grids at the page index and highlighted row kept in session and, on
' the first request only, copies each locked resource record into its edit form. Last, for a
' numeric locked project ID, it counts seven kinds of related records and shows each count on its
' own label. Which records and rows appear is driven entirely by session keys.
Imports System.Web.UI.WebControls

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            On Error GoTo skip
        End If
        ' Both contact login types are sent to their own console page before any other work, so
        ' they never reach the resource forms.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ErrorMessage.Text = ""
        ' A stored LCID of zero leaves the session locale unchanged. The LCID is applied before
        ' any values are read into text boxes, so number formatting follows it.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If
        Dim x As Object
        ' A missing LoggedIn key is treated as an expired session and sent to the login page with
        ' the SessionTimeout flag.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Tooltips and translation run only on the first request; translation is skipped when the
        ' session language is English.
        If Not Page.IsPostBack Then LoadToolTips()
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()
        Dim oRs As New ADODB.Recordset

        ' The project lookup needs a locked project ID in session. The ID's single quotes are
        ' doubled so that it can sit inside the quoted criteria literal.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            Dim ProjectID = Session("RecordLockProjectID")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Project", "ProjectName, SteeringCommitteeID, ProjectPlayersID", "ProjectID = '" & Replace(Session("RecordLockProjectID"), "'", "''") & "'", 9999, "ProjectID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                ' The caption prefix is an application value keyed by language plus a fixed
                ' phrase. For example, language "English" reads the key "English Resources for
                ' Project", and the project name is appended after a space.
                ResourceLabel.Text = Application.Item(Session("Language") & " Resources for Project") & " " & oRs.Fields("ProjectName").Value
                Dim SteeringCommitteeID
                ' Both cached IDs are replaced only when the column holds a value. A null column
                ' leaves whatever an earlier project stored under the same session key.
                If Not IsDBNull(oRs.Fields("SteeringCommitteeID").Value) Then
                    SteeringCommitteeID = oRs.Fields("SteeringCommitteeID").Value
                    Session.Remove("RecordLockSteeringCommitteeID")
                    Session.Add("RecordLockSteeringCommitteeID", oRs.Fields("SteeringCommitteeID").Value)
                End If
                Dim ProjectPlayersID
                If Not IsDBNull(oRs.Fields("ProjectPlayersID").Value) Then
                    ProjectPlayersID = oRs.Fields("ProjectPlayersID").Value
                    Session.Remove("RecordLockProjectPlayersID")
                    Session.Add("RecordLockProjectPlayersID", oRs.Fields("ProjectPlayersID").Value)
                End If
            End If
            oRs.Close()
            oBiz = Nothing
        Else
            Dim ProjectID = ""
        End If

        ' Each dropdown below is filled only while it has no items. When a list keeps its items
        ' across postbacks, this means one query per page lifetime. Each list starts with a blank
        ' entry so that nothing is preselected.
        If ppAgentList.Items.Count < 1 Then
            ppAgentList.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            ' The same agent query fills both agent lists. Null agent IDs are skipped, and each
            ' entry uses the ID as both text and value.
            oRs = oBiz.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("AgentID").Value) Then
                        ppAgentList.Items.Add(New ListItem(oRs.Fields("AgentID").Value, oRs.Fields("AgentID").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If scAgentList.Items.Count < 1 Then
            scAgentList.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("AgentID").Value) Then
                        scAgentList.Items.Add(New ListItem(oRs.Fields("AgentID").Value, oRs.Fields("AgentID").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        ' Status lists start with a single space rather than an empty string, and they add every
        ' status row without a null check.
        If ppStatus.Items.Count < 1 Then
            ppStatus.Items.Add(" ")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.getStatusList("ProjectResource", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    ppStatus.Items.Add(New ListItem(oRs.Fields("Status").Value, oRs.Fields("Status").Value))
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        ' Booking types and roles are limited to the Project module. Each entry is built from text
        ' alone.
        If ppBookingType.Items.Count < 1 Then
            ppBookingType.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("BookingType", "BookingType", "EAModule = 'Project'", 9999, "BookingTypeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()
                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("BookingType").Value) Then
                        ppBookingType.Items.Add(New ListItem(oRs.Fields("BookingType").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If ppRole.Items.Count < 1 Then
            ppRole.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Role", "Role", "EAModule = 'Project'", 9999, "Role Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("Role").Value) Then
                        ppRole.Items.Add(New ListItem(oRs.Fields("Role").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If aAsset.Items.Count < 1 Then
            aAsset.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            ' Only assets with a positive ID that are not already named by any ProjectResource row
            ' are offered; that check covers every project, not just this one. Rows are ordered by
            ' AssetName, but the Asset column is what is displayed.
            oRs = oBiz.EAGet("Asset", "AssetID, Asset, AssetName", "AssetID > 0 and Asset Not In (Select ResourceName as Asset from ProjectResource)", 9999, "AssetName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("Asset").Value) Then
                        aAsset.Items.Add(New ListItem(oRs.Fields("Asset").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If scStatus.Items.Count < 1 Then
            scStatus.Items.Add(" ")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.getStatusList("ProjectResource", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    scStatus.Items.Add(New ListItem(oRs.Fields("Status").Value, oRs.Fields("Status").Value))
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If scBookingType.Items.Count < 1 Then
            scBookingType.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("BookingType", "BookingType", "EAModule = 'Project'", 9999, "BookingTypeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("BookingType").Value) Then
                        scBookingType.Items.Add(New ListItem(oRs.Fields("BookingType").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        ' The asset status list reuses the ProjectResource status set, the same set used by the
        ' two other status lists.
        If AssetStatus.Items.Count < 1 Then
            AssetStatus.Items.Add(" ")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.getStatusList("ProjectResource", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    AssetStatus.Items.Add(New ListItem(oRs.Fields("Status").Value))
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        If scRole.Items.Count < 1 Then
            scRole.Items.Add("")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Role", "Role", "EAModule = 'Project'", 9999, "Role Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()

                While Not oRs.EOF
                    If Not IsDBNull(oRs.Fields("Role").Value) Then
                        scRole.Items.Add(New ListItem(oRs.Fields("Role").Value))
                    End If
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        ' Restoring unsaved form data happens only on the first request and only after every list
        ' above has been filled.
        If Not Page.IsPostBack Then RestoreDirtyData()
        '20081029 ProjectPlayerResourceID added start
        ProjectPlayerResourceID.Text = Session("RecordLockProjectPlayersResourceID")
        ' The saved page index is set before binding so that the grid rebinds on the same page the
        ' user last viewed.
        If Not IsNothing(Session("ProjectResourcesPageProjectPlayersIndex")) Then DataGrid1.CurrentPageIndex = Session("ProjectResourcesPageProjectPlayersIndex")
        BindData1()
        ' The session value is used directly as a row index on the current grid page. If no row
        ' exists at that index, SelectedItem is Nothing and the colour lines raise an error.
        If Not IsNothing(Session("HighlightedProjectPlayersAgentID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedProjectPlayersAgentID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            ' While a row is highlighted, the add button shows the localized "Modify Player"
            ' caption instead of its usual text.
            AddIndividual.Text = Application.Item(Session("Language") & " Modify Player")
        End If
        ' The record is loaded into the form only on the first request, so that postbacks keep
        ' what the user has typed. The ID is concatenated unquoted, so it must be numeric.
        If Not IsNothing(Session("RecordLockProjectPlayersResourceID")) And Not Page.IsPostBack Then
            Dim criteria As String = "ProjectResourceID = " & Session("RecordLockProjectPlayersResourceID")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("ProjectResource", "*", criteria, 1, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                If Not IsDBNull(oRs.Fields("ResourceName").Value) Then
                    ' Rather than selecting a matching entry, the code selects the first item (the
                    ' blank one), overwrites its text with the stored name, and then locks the
                    ' list. The resource name therefore cannot be changed while a record is open.
                    ppAgentList.SelectedIndex = 0
                    ppAgentList.SelectedItem.Text = oRs.Fields("ResourceName").Value
                    ppAgentList.Enabled = False
                End If
                If Not IsDBNull(oRs.Fields("StandardRate").Value) Then
                    ppStandardRate.Text = oRs.Fields("StandardRate").Value
                End If
                If Not IsDBNull(oRs.Fields("OvertimeRate").Value) Then
                    ppOvertimeRate.Text = oRs.Fields("OvertimeRate").Value
                End If
                If Not IsDBNull(oRs.Fields("ResourceStatus").Value) Then
                    ' The status, booking type and role lists use the same trick: the stored text
                    ' is written into item 0 instead of being looked up among the loaded items.
                    ppStatus.SelectedIndex = 0
                    ppStatus.SelectedItem.Text = oRs.Fields("ResourceStatus").Value
                End If

                If Not IsDBNull(oRs.Fields("BookingType").Value) Then
                    ppBookingType.SelectedIndex = 0
                    ppBookingType.SelectedItem.Text = oRs.Fields("BookingType").Value
                End If
                If Not IsDBNull(oRs.Fields("Role").Value) Then
                    ppRole.SelectedIndex = 0
                    ppRole.SelectedItem.Text = oRs.Fields("Role").Value
                End If
                ' Removal is enabled only when the locked record actually exists.
                RemoveProjectPlayer.Enabled = True
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        '20081029 ProjectPlayerResourceID added end
        '20081018 ProjectAssetID added start
        AssetResourceID.Text = Session("RecordLockProjectResourceAssetID")
        If Not IsNothing(Session("ProjectResourcesPageAssetIndex")) Then Datagrid2.CurrentPageIndex = Session("ProjectResourcesPageAssetIndex")
        BindData2()
        ' This asset grid highlight follows the same index rule as the player grid. The caption
        ' switches to the localized "Modify Asset".
        If Not IsNothing(Session("HighlightedProjectResourceAssetID")) Then
            Datagrid2.SelectedIndex = Session("HighlightedProjectResourceAssetID")
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            AddAsset.Text = Application.Item(Session("Language") & " Modify Asset")
        End If
        ' The asset form has no booking type or role fields, but it does have projected and actual
        ' cost. The rest of the load mirrors the player form, including writing the name into the
        ' blank first item and disabling the list.
        If Not IsNothing(Session("RecordLockProjectResourceAssetID")) And Not Page.IsPostBack Then
            Dim criteria As String = "ProjectResourceID = " & Session("RecordLockProjectResourceAssetID")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("ProjectResource", "*", criteria, 1, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                If Not IsDBNull(oRs.Fields("ResourceName").Value) Then
                    aAsset.SelectedIndex = 0
                    aAsset.SelectedItem.Text = oRs.Fields("ResourceName").Value
                    aAsset.Enabled = False
                End If
                If Not IsDBNull(oRs.Fields("StandardRate").Value) Then
                    aStandardRate.Text = oRs.Fields("StandardRate").Value
                End If
                If Not IsDBNull(oRs.Fields("OvertimeRate").Value) Then
                    aOvertimeRate.Text = oRs.Fields("OvertimeRate").Value
                End If
                If Not IsDBNull(oRs.Fields("ResourceStatus").Value) Then
                    AssetStatus.SelectedIndex = 0
                    AssetStatus.SelectedItem.Text = oRs.Fields("ResourceStatus").Value
                End If
                If Not IsDBNull(oRs.Fields("ProjectedCost").Value) Then
                    aProjectedCost.Text = oRs.Fields("ProjectedCost").Value
                End If
                If Not IsDBNull(oRs.Fields("ActualCost").Value) Then
                    aActualCost.Text = oRs.Fields("ActualCost").Value
                End If
                RemoveAsset.Enabled = True
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        '20081018 ProjectAssetID added end
        '20080625 steering committee added start
        SteeringCommitteeResourceID.Text = Session("RecordLockSteeringCommitteeResourceID")
        ' The steering committee grid restores its page index and highlighted row in the same way
        ' as the other two grids, using its own session keys.
        If Not IsNothing(Session("ProjectResourcesPageSteeringCommitteeIndex")) Then Datagrid3.CurrentPageIndex = Session("ProjectResourcesPageSteeringCommitteeIndex")
        BindData3()
        If Not IsNothing(Session("HighlightedSteeringCommitteeAgentID")) Then
            Datagrid3.SelectedIndex = Session("HighlightedSteeringCommitteeAgentID")
            Datagrid3.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid3.SelectedItem.ForeColor = System.Drawing.Color.White
            AddSteeringCommitteeResource.Text = Application.Item(Session("Language") & " Modify Member")
        End If
        ' This fills the steering committee form from its locked ProjectResource row, using the
        ' same first-item overwrite as the player form.
        If Not IsNothing(Session("RecordLockSteeringCommitteeResourceID")) And Not Page.IsPostBack Then
            Dim criteria As String = "ProjectResourceID = " & Session("RecordLockSteeringCommitteeResourceID")
            Dim oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("ProjectResource", "*", criteria, 1, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                If Not IsDBNull(oRs.Fields("ResourceName").Value) Then
                    scAgentList.SelectedIndex = 0
                    scAgentList.SelectedItem.Text = oRs.Fields("ResourceName").Value
                    scAgentList.Enabled = False
                End If
                If Not IsDBNull(oRs.Fields("StandardRate").Value) Then
                    scStandardRate.Text = oRs.Fields("StandardRate").Value
                End If
                If Not IsDBNull(oRs.Fields("OvertimeRate").Value) Then
                    scOvertimeRate.Text = oRs.Fields("OvertimeRate").Value
                End If
                If Not IsDBNull(oRs.Fields("ResourceStatus").Value) Then
                    scStatus.SelectedIndex = 0
                    scStatus.SelectedItem.Text = oRs.Fields("ResourceStatus").Value
                End If

                If Not IsDBNull(oRs.Fields("BookingType").Value) Then
                    scBookingType.SelectedIndex = 0
                    scBookingType.SelectedItem.Text = oRs.Fields("BookingType").Value
                End If
                If Not IsDBNull(oRs.Fields("Role").Value) Then
                    scRole.SelectedIndex = 0
                    scRole.SelectedItem.Text = oRs.Fields("Role").Value
                End If
                RemoveSteeringCommitteeMember.Enabled = True
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        '20080625 steering committee added end
        Dim oDs As DataSet
        ' AndAlso means IsNumeric is never called on a missing ID. The numeric check also allows
        ' the ID to be concatenated unquoted into each criteria string below.
        If Not IsNothing(Session("RecordLockProjectID")) AndAlso IsNumeric(Session("RecordLockProjectID")) Then
            oDs = New DataSet
            ' A fresh late-bound business object is created for each count and released
            ' afterwards. This object returns a DataSet, and only the row count of its first table
            ' is used.
            x = CreateObject("BizClass.NET")
            oDs = x.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Labels are restyled and relabelled only for a non-zero count; at zero they keep
            ' their existing text. For example, 1 row gives "1  Worklog" and 3 rows give "3
            ' Worklogs", with two spaces between the number and the word.
            If oDs.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = System.Drawing.Color.DarkBlue
                Worklog.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = oDs.Tables(0).Rows.Count & "  Worklog"
                Else
                    Worklog.Text = oDs.Tables(0).Rows.Count & "  Worklogs"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            oDs = x.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Resources.ForeColor = System.Drawing.Color.DarkBlue
                Resources.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Resources.Text = oDs.Tables(0).Rows.Count & "  Resource"
                Else
                    Resources.Text = oDs.Tables(0).Rows.Count & "  Resources"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            oDs = x.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Phases.ForeColor = System.Drawing.Color.DarkBlue
                Phases.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Phases.Text = oDs.Tables(0).Rows.Count & "  Phase"
                Else
                    Phases.Text = oDs.Tables(0).Rows.Count & "  Phases"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            oDs = x.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Items.ForeColor = System.Drawing.Color.DarkBlue
                Items.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Items.Text = oDs.Tables(0).Rows.Count & "  Item"
                Else
                    Items.Text = oDs.Tables(0).Rows.Count & "  Items"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            ' Attachments are matched by module name and module ID, so only attachments filed
            ' under Project with this ID are counted.
            oDs = x.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = oDs.Tables(0).Rows.Count & "  Attachment"
                Else
                    Attachments.Text = oDs.Tables(0).Rows.Count & "  Attachments"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            ' An association counts whether the project is on its owning side or its associated
            ' side.
            oDs = x.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Associations.Text = oDs.Tables(0).Rows.Count & "  Association"
                Else
                    Associations.Text = oDs.Tables(0).Rows.Count & "  Associations"
                End If
            End If
            oDs.Dispose()
            x = Nothing

            x = CreateObject("BizClass.NET")
            ' Dependencies are counted only where the project is the owning module, unlike
            ' associations, which count both sides.
            oDs = x.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oDs.Tables(0).Rows.Count > 0 Then
                Dependencies.ForeColor = System.Drawing.Color.DarkBlue
                Dependencies.Font.Bold = True
                If oDs.Tables(0).Rows.Count = 1 Then
                    Dependencies.Text = oDs.Tables(0).Rows.Count & "  Dependency"
                Else
                    Dependencies.Text = oDs.Tables(0).Rows.Count & "  Dependencies"
                End If
            End If
            oDs.Dispose()
            x = Nothing

        End If
skip:
    End Sub

End Class
