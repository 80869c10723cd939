' The shared list, lookup and routing methods that pages of many modules call: status, priority,
' categorization and company lists, status transitions, attachments, saved search criteria, group
' and agent assignment, predefined approvals and tasks, outage minutes, and a few small helpers.
' Tables: db/04-lists.sql (and 01-core.sql). Values the pages pass with their quotes doubled for
' SQL text (file names, tiers, criteria) are undoubled by Unquote and bound as @p0.. parameters;
' where clauses the pages hand over are used as given.

Partial Public Class EasyAccessBiz

#Region " Status lists and transitions "

    ''' <summary>The module's statuses (column Status), in StatusID order.</summary>
    Public Function getStatusList(ByVal EAModule As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT StatusID, Status, StatusValue, EAModule FROM Status WHERE EAModule = @p0 ORDER BY StatusID", Unquote(EAModule))
    End Function

    ' Company, BusinessUnit, Site, Organization and Department lists, kept in Status under these names.
    Public Function getCompanyStatusList(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT Status AS CompanyStatus FROM Status WHERE EAModule = 'Company' ORDER BY StatusID")
    End Function

    Public Function getCompanyCategoryList(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT Status AS CompanyCategory FROM Status WHERE EAModule = 'CompanyCategory' ORDER BY StatusID")
    End Function

    Public Function getConnectivityList(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT Status AS Connectivity FROM Status WHERE EAModule = 'Connectivity' ORDER BY StatusID")
    End Function

    ''' <summary>
    ''' False when the module enforces status transitions (EAModule.StatusTransition = 'Enabled') and
    ''' no StatusTransition row allows the record's current status (or 'Initial Create' for a new
    ''' record) to become NewStatus. Keeping the same status is always allowed.
    ''' </summary>
    Public Function CheckStatusTransition(ByVal EAModule As Object, ByVal RecordID As Object, ByVal NewStatus As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim m As String = Unquote(EAModule)
        Dim toStatus As String = Unquote(NewStatus)
        Try
            If CInt(SqlServer.Scalar("SELECT count(*) FROM EAModule WHERE EAModule = @p0 AND StatusTransition = 'Enabled'", m)) = 0 Then Return True
            Dim fromStatus As String = "Initial Create"
            Dim rec As DataRow = ModuleRecord(m, RecordID, "")
            If Not rec Is Nothing Then fromStatus = FieldText(rec, "Status")
            If fromStatus = toStatus Then Return True
            Return CInt(SqlServer.Scalar("SELECT count(*) FROM StatusTransition WHERE EAModule = @p0 AND FromStatus = @p1 AND ToStatus = @p2", m, fromStatus, toStatus)) > 0
        Catch
            Return True
        End Try
    End Function

    ''' <summary>The module's priorities (PriorityID, PriorityValue), 1 first.</summary>
    Public Function getPriorityList(ByVal EAModule As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT PriorityID, PriorityValue, EAModule FROM Priority WHERE EAModule = @p0 ORDER BY PriorityID", Unquote(EAModule))
    End Function

    ''' <summary>
    ''' The module's enabled SLAs (SLAName). SoftwareCompliance calls it with the context only; that
    ''' form lists the SLAs of every module.
    ''' </summary>
    Public Function getSLAShortList(ByVal EAModule As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        If Context.Length < 3 Then Return GetRecordset("SELECT SLAID, SLAName, EAModule FROM SLA WHERE Enabled = 'TRUE' ORDER BY SLAName")
        Return GetRecordset("SELECT SLAID, SLAName, EAModule FROM SLA WHERE Enabled = 'TRUE' AND EAModule = @p0 ORDER BY SLAName", Unquote(EAModule))
    End Function

#End Region

#Region " Categorizations and group assignment "

    ' Categorizations of the module, or of no module; every module when EAModule is blank.
    Private Shared Function TierList(ByVal Column As String, ByVal EAModule As Object, ByVal Tiers As Object, ByVal Depth As Integer) As ADODB.Recordset
        Dim sql As String = "SELECT DISTINCT " & Column & " FROM Categorizations WHERE coalesce(" & Column & ", '') <> ''"
        Dim args As New List(Of Object)
        If Trim(Unquote(EAModule)) <> "" Then
            sql &= " AND (EAModule = @p0 OR coalesce(EAModule, '') = '')"
            args.Add(Trim(Unquote(EAModule)))
        End If
        Dim names() As String = {"Product", "Version", "Platform"}
        For i As Integer = 0 To Depth - 1
            sql &= " AND coalesce(" & names(i) & ", '') = @p" & args.Count
            args.Add(Tier(Tiers, i))
        Next
        Return New ADODB.Recordset(SqlServer.Query(sql & " ORDER BY " & Column, args.ToArray()))
    End Function

    ' Tier i of the array the pages pass (product, version, platform, database); "" when missing.
    Private Shared Function Tier(ByVal Tiers As Object, ByVal i As Integer) As String
        If TypeOf Tiers Is Array Then
            Dim a As Array = CType(Tiers, Array)
            If i > a.GetUpperBound(0) Then Return ""
            Return Trim(Unquote(a.GetValue(i)))
        End If
        If i = 0 Then Return Trim(Unquote(Tiers))
        Return ""
    End Function

    Public Function getProductList(ByVal EAModule As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return TierList("Product", EAModule, Nothing, 0)
    End Function

    Public Function getVersionList(ByVal EAModule As Object, ByVal Product As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return TierList("Version", EAModule, New Object() {Product}, 1)
    End Function

    ' Tiers: (product, version, ...).
    Public Function getPlatformList(ByVal EAModule As Object, ByVal Tiers As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return TierList("Platform", EAModule, Tiers, 2)
    End Function

    ' Tiers: (product, version, platform, ...).
    Public Function getDatabaseList(ByVal EAModule As Object, ByVal Tiers As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return TierList("DB", EAModule, Tiers, 3)
    End Function

    ''' <summary>
    ''' The groups (GroupName) GroupAssignments routes the module's categorization to; Tiers is
    ''' (product, version, platform, database). An assignment's blank tier matches any value.
    ''' A recordset here, a DataSet for BizClass.NET (Wrap).
    ''' </summary>
    Public Function getAssignToGroup(ByVal EAModule As Object, ByVal Tiers As Object, ByVal ParamArray Context() As Object) As Object
        Return Wrap(SqlServer.Query("SELECT DISTINCT GroupName FROM GroupAssignments WHERE EAModule = @p0 AND coalesce(GroupName, '') <> ''" & _
            " AND coalesce(AssignProduct, '') IN ('', @p1) AND coalesce(AssignVersion, '') IN ('', @p2)" & _
            " AND coalesce(AssignPlatform, '') IN ('', @p3) AND coalesce(AssignDatabase, '') IN ('', @p4) ORDER BY GroupName", _
            Unquote(EAModule), Tier(Tiers, 0), Tier(Tiers, 1), Tier(Tiers, 2), Tier(Tiers, 3)))
    End Function

#End Region

#Region " Agent assignment "

    ''' <summary>
    ''' Gives the saved record an agent (AssignedTo; Implementor for a Task) and returns the agent, or
    ''' "". The first enabled AgentAssignments rule of the module whose AssignmentCriteria the record
    ''' meets decides: 'Individual' names the agent, otherwise its AssignmentGroup is used. When a
    ''' group was chosen on the page, only rules for that group (or individual rules) apply, and with
    ''' no rule the chosen group is used round robin. Within a group: the available members (logged
    ''' in, unless AssignIfNotLoggedIn is TRUE), least recently assigned first ('Round Robin') or
    ''' fewest open records first ('Load Balancing'). The requisition form's call leaves out the
    ''' module: (RecordID, Group, context).
    ''' </summary>
    Public Function AssignToAgent(ByVal EAModule As Object, ByVal RecordID As Object, ByVal GroupName As Object, ByVal ParamArray Context() As Object) As String
        If Context.Length < 3 Then
            GroupName = RecordID
            RecordID = EAModule
            EAModule = "Requisition"
        End If
        Dim m As String = Trim(Unquote(EAModule))
        Dim group As String = Trim(Unquote(GroupName))
        If Not IsNumeric(RecordID) OrElse Not System.Text.RegularExpressions.Regex.IsMatch(m, "^\w+$") Then Return ""
        Dim agentColumn As String = If(LCase(m) = "task", "Implementor", "AssignedTo")
        Dim groupColumn As String = If(LCase(m) = "task", "ImplementorGroup", "AssignedToGroup")
        Dim agent As String = ""
        Dim kind As String = "Round Robin"
        Dim loggedInOnly As Boolean = False
        Try
            For Each rule As DataRow In SqlServer.Query("SELECT * FROM AgentAssignments WHERE EAModule = @p0 AND upper(Enabled) = 'TRUE' ORDER BY AssignmentID", m).Rows
                Dim ruleKind As String = FieldText(rule, "AssignmentType")
                Dim target As String = Trim(FieldText(rule, "AssignmentGroup"))
                If group <> "" AndAlso ruleKind <> "Individual" AndAlso LCase(target) <> LCase(group) Then Continue For
                If Not Meets(m, RecordID, FieldText(rule, "AssignmentCriteria")) Then Continue For
                kind = ruleKind
                loggedInOnly = UCase(FieldText(rule, "AssignIfNotLoggedIn")) = "FALSE"
                If kind = "Individual" Then agent = target Else group = target
                Exit For
            Next
            If agent = "" AndAlso group <> "" Then agent = PickAgent(m, agentColumn, group, kind, loggedInOnly)
            If agent = "" Then Return ""
            Dim idColumn As String = ModuleIDColumn(m)
            SqlServer.Execute("UPDATE " & m & " SET " & agentColumn & " = @p0 WHERE " & idColumn & " = @p1", agent, CLng(RecordID))
            If kind <> "Individual" Then
                SqlServer.Execute("UPDATE " & m & " SET " & groupColumn & " = @p0 WHERE " & idColumn & " = @p1 AND coalesce(" & groupColumn & ", '') = ''", group, CLng(RecordID))
            End If
        Catch
            Return ""
        End Try
        Return agent
    End Function

    ' True when the module's record RecordID meets Criteria (blank: any record); False on an error.
    Private Shared Function Meets(ByVal m As String, ByVal RecordID As Object, ByVal Criteria As String) As Boolean
        Try
            Return Not ModuleRecord(m, RecordID, Criteria) Is Nothing
        Catch
            Return False
        End Try
    End Function

    ' The member of the group to assign next, or "".
    Private Shared Function PickAgent(ByVal m As String, ByVal AgentColumn As String, ByVal Group As String, ByVal Kind As String, ByVal LoggedInOnly As Boolean) As String
        Dim order As String = "(SELECT max(t." & ModuleIDColumn(m) & ") FROM " & m & " t WHERE t." & AgentColumn & " = gm.AgentID)"
        If Kind = "Load Balancing" Then
            order = "(SELECT count(*) FROM " & m & " t WHERE t." & AgentColumn & " = gm.AgentID AND coalesce(t.Status, '') NOT IN ('Closed', 'Resolved', 'Completed', 'Cancelled', 'Rejected'))"
        End If
        Dim sql As String = "SELECT gm.AgentID FROM GroupMembers gm JOIN Groups g ON g.GroupID = gm.GroupID JOIN Agents a ON a.AgentID = gm.AgentID" & _
            " WHERE g.GroupName = @p0 AND coalesce(a.AgentStatus, 'Available') = 'Available'"
        If LoggedInOnly Then sql &= " AND coalesce(a.Status, 'Logged Out') <> 'Logged Out'"
        Dim t As DataTable = SqlServer.Query(sql & " ORDER BY " & order & " NULLS FIRST, gm.AgentID LIMIT 1", Group)
        If t.Rows.Count = 0 Then Return ""
        Return AsText(t.Rows(0)(0))
    End Function

    ''' <summary>Recounts each agent's open incidents (Agents.AssignedIncidents, the Agents page's Assignment Count).</summary>
    Public Function checkAssignmentCount(ByVal ParamArray Context() As Object) As Boolean
        Try
            SqlServer.Execute("UPDATE Agents SET AssignedIncidents = (SELECT count(*) FROM Incident i WHERE i.AssignedTo = Agents.AgentID" & _
                " AND coalesce(i.Status, '') NOT IN ('Closed', 'Resolved', 'Cancelled'))")
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region " Predefined approvals and tasks "

    ''' <summary>
    ''' Adds to the saved record the enabled PreDefinedApprovals of the module whose Criteria it meets,
    ''' as 'Pending Approval' rows of Approval, skipping an approver or group it already has.
    ''' Submitter is the login (some pages pass the create date there; then the context's login is
    ''' used). Returns how many were added.
    ''' </summary>
    Public Function checkPreDefinedApprovals(ByVal RecordID As Object, ByVal EAModule As Object, ByVal Submitter As Object, ByVal ParamArray Context() As Object) As Integer
        Dim m As String = Trim(Unquote(EAModule))
        Dim who As String = SubmitterOf(Submitter, Context)
        Dim added As Integer = 0
        Try
            For Each p As DataRow In SqlServer.Query("SELECT * FROM PreDefinedApprovals WHERE EAModule = @p0 AND upper(coalesce(Enabled, 'TRUE')) = 'TRUE' ORDER BY PreDefinedApprovalID", m).Rows
                If Not Meets(m, RecordID, FieldText(p, "Criteria")) Then Continue For
                If CInt(SqlServer.Scalar("SELECT count(*) FROM Approval WHERE EAModule = @p0 AND EAModuleID = @p1 AND coalesce(ApproverName, '') = @p2 AND coalesce(ApprovalGroup, '') = @p3", _
                    m, CLng(RecordID), FieldText(p, "ApproverName"), FieldText(p, "ApprovalGroup"))) > 0 Then Continue For
                SqlServer.Execute("INSERT INTO Approval (EAModule, EAModuleID, Sequence, Phase, ApprovalType, ApproverName, ApprovalGroup, Comments, Status, CreateDate, Submitter, LastModifiedBy, LastModifiedDate)" & _
                    " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, 'Pending Approval', @p8, @p9, @p10, @p11)", _
                    m, CLng(RecordID), Blank(p("Sequence")), Blank(p("Phase")), Blank(p("ApprovalType")), Blank(p("ApproverName")), _
                    Blank(p("ApprovalGroup")), Blank(p("Comments")), Now, who, who, Now)
                added += 1
            Next
        Catch
        End Try
        Return added
    End Function

    ''' <summary>
    ''' Adds to the saved record the enabled PreDefinedTasks of the module whose Criteria it meets, as
    ''' 'New' Task rows tied to it (EAModule, EAModuleID), skipping a Summary it already has. Returns
    ''' how many were added.
    ''' </summary>
    Public Function checkPreDefinedTasks(ByVal RecordID As Object, ByVal EAModule As Object, ByVal Submitter As Object, ByVal ParamArray Context() As Object) As Integer
        Dim m As String = Trim(Unquote(EAModule))
        Dim who As String = SubmitterOf(Submitter, Context)
        Dim added As Integer = 0
        Try
            For Each p As DataRow In SqlServer.Query("SELECT * FROM PreDefinedTasks WHERE EAModule = @p0 AND upper(coalesce(Enabled, 'TRUE')) = 'TRUE' ORDER BY PreDefinedTaskID", m).Rows
                If Not Meets(m, RecordID, FieldText(p, "Criteria")) Then Continue For
                If CInt(SqlServer.Scalar("SELECT count(*) FROM Task WHERE EAModule = @p0 AND EAModuleID = @p1 AND coalesce(Summary, '') = @p2", _
                    m, CLng(RecordID), FieldText(p, "Summary"))) > 0 Then Continue For
                SqlServer.Execute("INSERT INTO Task (EAModule, EAModuleID, Summary, Sequence, Priority, ImplementorGroup, Implementor, Status, CreateDate, Submitter, LastModifiedBy, LastModifiedDate)" & _
                    " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 'New', @p7, @p8, @p9, @p10)", _
                    m, CLng(RecordID), Blank(p("Summary")), Blank(p("Sequence")), p("Priority"), Blank(p("ImplementorGroup")), _
                    Blank(p("Implementor")), Now, who, who, Now)
                added += 1
            Next
        Catch
        End Try
        Return added
    End Function

    ' The login behind a predefined item: Submitter, unless a page passed a date (or nothing) there.
    Private Shared Function SubmitterOf(ByVal Submitter As Object, ByVal Context() As Object) As String
        If AsText(Submitter) <> "" AndAlso Not IsDate(Submitter) Then Return Unquote(Submitter)
        If Context.Length > 1 Then Return Unquote(Context(1))
        Return ""
    End Function

    ' A text column's value, NULL when blank.
    Private Shared Function Blank(ByVal Value As Object) As Object
        If Trim(AsText(Value)) = "" Then Return DBNull.Value
        Return AsText(Value)
    End Function

#End Region

#Region " Attachments and saved search criteria "

    ''' <summary>The record's attachments (FileName holds the full path).</summary>
    Public Function getAttachmentList(ByVal RecordID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM Attachments WHERE EAModule = @p0 AND EAModuleID = @p1 ORDER BY AttachmentID", Unquote(EAModule), CLng(Val(AsText(RecordID))))
    End Function

    ''' <summary>
    ''' Records an attachment the page has stored: Values = (module, record ID, file path, date,
    ''' size in bytes[, comments]). Returns the new AttachmentID.
    ''' </summary>
    Public Function saveAttachment(ByVal Values As Object, ByVal ParamArray Context() As Object) As String
        Dim v As New List(Of Object)
        For Each x As Object In CType(Values, Array)
            v.Add(x)
        Next
        While v.Count < 6
            v.Add(Nothing)
        End While
        Dim fileDate As Date = Now
        If IsDate(v(3)) Then fileDate = CDate(v(3))
        Return AsText(SqlServer.Scalar("INSERT INTO Attachments (EAModule, EAModuleID, FileName, FileDate, FileSize, Comments) VALUES (@p0, @p1, @p2, @p3, @p4, @p5) RETURNING AttachmentID", _
            Unquote(v(0)), CLng(Val(AsText(v(1)))), Unquote(v(2)), fileDate, CLng(Val(AsText(v(4)))), Blank(Unquote(v(5)))))
    End Function

    ''' <summary>
    ''' Saves an advanced-search where clause for Owner (a login or 'Global'); the pages pass it with
    ''' its quotes doubled. Returns the new CriteriaID.
    ''' </summary>
    Public Function SaveSearchCriteria(ByVal Owner As Object, ByVal Criteria As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As String
        Return AsText(SqlServer.Scalar("INSERT INTO SearchCriteria (AgentID, EAModule, Criteria) VALUES (@p0, @p1, @p2) RETURNING CriteriaID", _
            Unquote(Owner), Unquote(EAModule), Unquote(Criteria)))
    End Function

#End Region

#Region " Contacts, companies, agents and groups "

    ' Where is the page's where clause ("1=1", "ContactID = '...'").
    Public Function getContactList(ByVal Where As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM Contact WHERE " & WhereText(Where) & " ORDER BY ContactID")
    End Function

    ' Where is the page's where clause on Asset ("Owner = '...'").
    Public Function getContactAssetList(ByVal Where As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM Asset WHERE " & WhereText(Where) & " ORDER BY Asset")
    End Function

    Public Function getCompanyNameList(ByVal Where As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT CompanyID, CompanyName FROM Company WHERE " & WhereText(Where) & " ORDER BY CompanyName")
    End Function

    Public Function getCompanies(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT CompanyID, CompanyName FROM Company ORDER BY CompanyName")
    End Function

    Private Shared Function WhereText(ByVal Where As Object) As String
        If Trim(AsText(Where)) = "" Then Return "1=1"
        Return AsText(Where)
    End Function

    Public Function getAgents(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT AgentID, Name FROM Agents ORDER BY AgentID")
    End Function

    Public Function getGroupMembers(ByVal GroupID As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT GroupID, AgentID FROM GroupMembers WHERE GroupID = @p0 ORDER BY AgentID", CLng(Val(AsText(GroupID))))
    End Function

    Public Function getGroupPermissions(ByVal GroupID As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT GroupID, PermissionType, EAModule FROM GroupPermissions WHERE GroupID = @p0 ORDER BY EAModule, PermissionType", CLng(Val(AsText(GroupID))))
    End Function

    Public Function getPermissionTypes(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT PermissionType FROM PermissionTypes ORDER BY PermissionType")
    End Function

    ''' <summary>True when the agent is a member of the group named GroupName.</summary>
    Public Function CheckAgentInGroup(ByVal AgentID As Object, ByVal GroupName As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CInt(SqlServer.Scalar("SELECT count(*) FROM GroupMembers gm JOIN Groups g ON g.GroupID = gm.GroupID WHERE gm.AgentID = @p0 AND g.GroupName = @p1", _
            Unquote(AgentID), Unquote(GroupName))) > 0
    End Function

    ''' <summary>Values = (GroupID, AgentID): adds the member unless the group has it. "True" when added.</summary>
    Public Function saveGroupMember(ByVal Values As Object, ByVal ParamArray Context() As Object) As String
        Dim v As Array = CType(Values, Array)
        Dim n As Integer = SqlServer.Execute("INSERT INTO GroupMembers (GroupID, AgentID) SELECT @p0, @p1 WHERE NOT EXISTS (SELECT 1 FROM GroupMembers WHERE GroupID = @p2 AND AgentID = @p3)", _
            CLng(Val(AsText(v.GetValue(0)))), Unquote(v.GetValue(1)), CLng(Val(AsText(v.GetValue(0)))), Unquote(v.GetValue(1)))
        Return CStr(n > 0)
    End Function

    ''' <summary>Values = (GroupID, PermissionType, EAModule): adds the permission unless the group has it.</summary>
    Public Function saveGroupPermission(ByVal Values As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim v As Array = CType(Values, Array)
        Return SqlServer.Execute("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT @p0, @p1, @p2" & _
            " WHERE NOT EXISTS (SELECT 1 FROM GroupPermissions WHERE GroupID = @p3 AND PermissionType = @p4 AND EAModule = @p5)", _
            CLng(Val(AsText(v.GetValue(0)))), Unquote(v.GetValue(1)), Unquote(v.GetValue(2)), CLng(Val(AsText(v.GetValue(0)))), Unquote(v.GetValue(1)), Unquote(v.GetValue(2))) > 0
    End Function

    ''' <summary>The settings row (EAConfiguration 1).</summary>
    Public Function getSettings(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM EAConfiguration WHERE ConfigurationID = 1")
    End Function

#End Region

#Region " Outage, versions, trace and keyword check "

    ''' <summary>
    ''' Minutes from StartDate to EndDate that fall within the named SLA's hours (SLAStartTime to
    ''' SLAEndTime, 'HH:mm', on the days marked TRUE); all the minutes when there is no such SLA.
    ''' </summary>
    Public Function CalculateOutage(ByVal StartDate As Object, ByVal EndDate As Object, ByVal SLAName As Object) As Double
        If Not IsDate(StartDate) OrElse Not IsDate(EndDate) Then Return 0
        Dim t0 As Date = CDate(StartDate)
        Dim t1 As Date = CDate(EndDate)
        If t1 <= t0 Then Return 0
        Dim sla As DataTable = SqlServer.Query("SELECT * FROM SLA WHERE SLAName = @p0 ORDER BY SLAID", Unquote(SLAName))
        If sla.Rows.Count = 0 Then Return Math.Round((t1 - t0).TotalMinutes, 2)
        Dim r As DataRow = sla.Rows(0)
        Dim opens, closes As TimeSpan
        If Not TimeSpan.TryParse(FieldText(r, "SLAStartTime"), opens) OrElse Not TimeSpan.TryParse(FieldText(r, "SLAEndTime"), closes) Then
            opens = TimeSpan.Zero
            closes = TimeSpan.Zero
        End If
        ' A closing time at or before the opening time runs into the next day (00:00 to 00:00: all day).
        If closes <= opens Then closes = closes.Add(TimeSpan.FromDays(1))
        Dim days() As String = {"SLASunday", "SLAMonday", "SLATuesday", "SLAWednesday", "SLAThursday", "SLAFriday", "SLASaturday"}
        Dim total As Double = 0
        Dim day As Date = t0.Date.AddDays(-1)
        While day <= t1.Date
            If UCase(FieldText(r, days(day.DayOfWeek))) <> "FALSE" Then
                Dim a As Date = If(day.Add(opens) > t0, day.Add(opens), t0)
                Dim b As Date = If(day.Add(closes) < t1, day.Add(closes), t1)
                If b > a Then total += (b - a).TotalMinutes
            End If
            day = day.AddDays(1)
        End While
        Return Math.Round(total, 2)
    End Function

    ' UpgradeDB requires "v1.1" or "v2" in it.
    Public Function GetCOMDLLVersion() As String
        Return "EasyAccess.biz v2.0 (" & GetType(EasyAccessBiz).Assembly.GetName().Version.ToString() & ")"
    End Function

    Public Function GetBizClassVersion() As String
        Return "BizClass.NET v2.0 (" & GetType(EasyAccessBiz).Assembly.GetName().Version.ToString() & ")"
    End Function

    ''' <summary>Writes a trace line (time, owner, session, ..., message) to the error log file.</summary>
    Public Function EATrace(ByVal ParamArray Details() As Object) As Boolean
        Dim parts As New List(Of String)
        For Each d As Object In Details
            If AsText(d) <> "" Then parts.Add(AsText(d))
        Next
        WriteLogLine("Trace: " & String.Join(" | ", parts.ToArray()))
        Return True
    End Function

    ''' <summary>True when search keywords carry SQL: a statement separator, a comment, or a statement form.</summary>
    Public Function SQLInjection(ByVal Text As Object) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(AsText(Text), _
            ";|--|/\*|\*/|\bxp_\w+|\b(drop|alter|truncate)\s+table\b|\bdelete\s+from\b|\binsert\s+into\b|\bupdate\s+\w+\s+set\b|\bunion\s+(all\s+)?select\b|\bexec(ute)?\s*\(|\bexec(ute)?\s+\w|\bshutdown\b", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

#End Region

End Class
