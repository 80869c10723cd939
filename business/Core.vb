' The business layer's core: the classes the pages create by name with CreateObject.
'   EasyAccess.biz (and its alias)     : EasyAccessBiz (results as ADODB recordsets)
'   BizClass.NET (and its alias)       : BizClassNET (EAGet, EASelect, EASPGet and getAssignToGroup
'                                        results as a System.Data.DataSet)
'   EasyAccess.bizPermission           : BizPermission (CheckPermissions without the context)
'   BizDataSet                         : BizDataSet (CheckCriteria)
' Every call ends with the caller's context (login type, login ID, session ID), sometimes followed
' by more values; those trailing arguments go into a ParamArray and are not needed here.
' All data goes through the SqlServer stand-in. New SQL takes its values as @p0.. parameters; the
' SQL pieces the pages hand over (table, fields, where clause, value slots) are used as given.
' Other parts add their methods to EasyAccessBiz in business/<Part>.vb (Partial Public Class).
Imports System.Configuration
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ProgId("EasyAccess.biz")>
Partial Public Class EasyAccessBiz

    ' Days a new installation runs before a licence must be recorded.
    Public Const TrialDays As Integer = 90

#Region " Generic data calls "

    ''' <summary>
    ''' SELECT TOP maxRows fields FROM table WHERE where ORDER BY orderBy, built from the pieces as
    ''' given (fields may carry "... from X union select ..."). The usual call is (table, fields,
    ''' where, maxRows, orderBy, context); some pages leave arguments out (Company.BindData: where, , 9999,
    ''' order) or put a 0 before the where clause (TaskAssociations.DirtyData), so the pieces are read from
    ''' the arguments in order.
    ''' </summary>
    Public Overridable Function EAGet(ByVal Table As Object, ByVal Fields As Object, ByVal ParamArray Args() As Object) As Object
        Dim i As Integer = 0
        Dim Where As Object = Nothing
        Dim MaxRows As Object = Nothing
        Dim OrderBy As Object = Nothing
        If Args.Length > 2 AndAlso Not TypeOf Args(0) Is String AndAlso IsNumeric(Args(0)) AndAlso IsClauseText(Args(1)) AndAlso Not IsClauseText(Args(2)) Then i = 1
        If i < Args.Length Then Where = Args(i)
        i += 1
        Do While i < Args.Length AndAlso TypeOf Args(i) Is System.Reflection.Missing
            i += 1
        Loop
        If i < Args.Length AndAlso Not IsClauseText(Args(i)) Then
            MaxRows = Args(i)
            i += 1
        End If
        Do While i < Args.Length AndAlso TypeOf Args(i) Is System.Reflection.Missing
            i += 1
        Loop
        If i < Args.Length AndAlso TypeOf Args(i) Is String Then OrderBy = Args(i)

        Dim sql As String = "SELECT "
        If IsNumeric(MaxRows) AndAlso Not TypeOf MaxRows Is Boolean Then
            If CLng(MaxRows) > 0 Then sql &= "TOP " & CLng(MaxRows) & " "
        End If
        sql &= CStr(Fields) & " FROM " & CStr(Table)
        If Trim(AsText(Where)) <> "" Then sql &= " WHERE " & CStr(Where)
        If Trim(AsText(OrderBy)) <> "" Then sql &= " ORDER BY " & CStr(OrderBy)
        Return Wrap(SqlServer.Query(sql))
    End Function

    ''' <summary>Runs a complete SELECT statement.</summary>
    Public Overridable Function EASelect(ByVal SelectSql As Object, ByVal ParamArray Context() As Object) As Object
        Return Wrap(SqlServer.Query(CStr(SelectSql)))
    End Function

    ''' <summary>
    ''' Runs an INSERT, UPDATE or DELETE. Returns the rows affected, or -1 when the trial has run out.
    ''' </summary>
    Public Function EASQL(ByVal Sql As Object, ByVal ParamArray Context() As Object) As Object
        If LicenceExpired() Then Return -1
        Return Math.Max(SqlServer.Execute(CStr(Sql)), 0)
    End Function

    ''' <summary>
    ''' Inserts one row built from the value slots ("Col = 'text'", "Col = 12", "Col = NULL"; Nothing
    ''' or "" is an unused slot) and returns the new IDColumn value as a Long, or -1 when the trial
    ''' has run out.
    ''' </summary>
    Public Function EASave(ByVal Table As Object, ByVal IDColumn As Object, ByVal Values As Object, ByVal ParamArray Context() As Object) As Object
        If LicenceExpired() Then Return -1
        Dim slots As List(Of String()) = ReadSlots(Values, Table)
        Dim sql As String
        If slots.Count = 0 Then
            sql = "INSERT INTO " & CStr(Table) & " DEFAULT VALUES"
        Else
            Dim cols As New List(Of String)
            Dim vals As New List(Of String)
            For Each s As String() In slots
                cols.Add(s(0))
                vals.Add(s(1))
            Next
            sql = "INSERT INTO " & CStr(Table) & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", vals) & ")"
        End If
        If Trim(AsText(IDColumn)) = "" Then
            SqlServer.Execute(sql)
            Return CLng(0)
        End If
        Dim id As Object = SqlServer.Scalar(sql & " RETURNING " & CStr(IDColumn))
        If id Is Nothing OrElse IsDBNull(id) Then Return CLng(0)
        Return CLng(id)
    End Function

    ''' <summary>
    ''' UPDATE Table SET value slots WHERE Where. Returns the ID it was given, or -1 when the trial has
    ''' run out. ModifiedBy is not written here: the pages put
    ''' LastModifiedBy into the slots themselves.
    ''' </summary>
    Public Function EAUpdate(ByVal ID As Object, ByVal Table As Object, ByVal Where As Object, ByVal ModifiedBy As Object, ByVal Values As Object, ByVal ParamArray Context() As Object) As Object
        If LicenceExpired() Then Return -1
        Dim sets As New List(Of String)
        For Each s As String() In ReadSlots(Values, Table)
            sets.Add(s(0) & " = " & s(1))
        Next
        If sets.Count > 0 Then
            Dim sql As String = "UPDATE " & CStr(Table) & " SET " & String.Join(", ", sets)
            If Trim(AsText(Where)) <> "" Then sql &= " WHERE " & CStr(Where)
            Dim audited As DataTable = AuditedValues(Table, Where)
            SqlServer.Execute(sql)
            If audited IsNot Nothing Then WriteAudit(ID, Table, Where, ModifiedBy, audited)
        End If
        Return ID
    End Function

    ''' <summary>
    ''' With Auditing enabled, the record's values of the fields the Auditing page lists for this
    ''' module (AuditFields), read before an EAUpdate; Nothing when there is nothing to audit.
    ''' </summary>
    Private Function AuditedValues(ByVal Table As Object, ByVal Where As Object) As DataTable
        If Trim(AsText(Where)) = "" OrElse AsText(SqlServer.Scalar("SELECT Auditing FROM EAConfiguration WHERE ConfigurationID = 1")) <> "Enabled" Then Return Nothing
        Dim fields As New List(Of String)
        For Each r As DataRow In SqlServer.Query("SELECT AuditField FROM AuditFields WHERE EAModule = @p0", Trim(AsText(Table))).Rows
            fields.Add(CStr(r(0)))
        Next
        If fields.Count = 0 Then Return Nothing
        Return SqlServer.Query("SELECT " & String.Join(", ", fields) & " FROM " & CStr(Table) & " WHERE " & CStr(Where))
    End Function

    ''' <summary>One Audit row (Action 'Modify') for each audited field whose value the update changed.</summary>
    Private Sub WriteAudit(ByVal ID As Object, ByVal Table As Object, ByVal Where As Object, ByVal ModifiedBy As Object, ByVal Before As DataTable)
        If Before.Rows.Count = 0 Then Exit Sub
        Dim After As DataTable = SqlServer.Query("SELECT * FROM " & CStr(Table) & " WHERE " & CStr(Where))
        If After.Rows.Count = 0 Then Exit Sub
        For Each c As DataColumn In Before.Columns
            Dim Was As String = FieldText(Before.Rows(0), c.ColumnName), Now As String = FieldText(After.Rows(0), c.ColumnName)
            If Was <> Now Then SqlServer.Execute("INSERT INTO Audit (ID, AuditField, AgentID, Action, EAModule, AuditDate, BeforeValue, AfterValue) VALUES (@p0, @p1, @p2, 'Modify', @p3, localtimestamp, @p4, @p5)", _
                AsText(ID), c.ColumnName, Unquote(ModifiedBy), Trim(AsText(Table)), Was, Now)
        Next
    End Sub

    ''' <summary>DELETE FROM Table WHERE Where; returns the rows deleted.</summary>
    Public Function EADelete(ByVal Table As Object, ByVal Where As Object, ByVal ParamArray Context() As Object) As Object
        Dim sql As String = "DELETE FROM " & CStr(Table)
        If Trim(AsText(Where)) <> "" Then sql &= " WHERE " & CStr(Where)
        Return SqlServer.Execute(sql)
    End Function

    ''' <summary>
    ''' Runs a stored-procedure call; the pages only use "sp_columns Table", which the SqlServer
    ''' stand-in answers with the table's columns (COLUMN_NAME, TYPE_NAME, ...).
    ''' </summary>
    Public Overridable Function EASPGet(ByVal ProcedureCall As Object, ByVal ParamArray Context() As Object) As Object
        Return Wrap(SqlServer.Query(CStr(ProcedureCall)))
    End Function

    ''' <summary>
    ''' The result face of EAGet, EASelect, EASPGet and getAssignToGroup: an ADODB recordset here,
    ''' a DataSet in BizClassNET.
    ''' </summary>
    Protected Overridable Function Wrap(ByVal Table As DataTable) As Object
        Return New ADODB.Recordset(Table)
    End Function

    ''' <summary>A query's rows as an ADODB recordset, for the list getters.</summary>
    Protected Function GetRecordset(ByVal Sql As String, ByVal ParamArray Args() As Object) As ADODB.Recordset
        Return New ADODB.Recordset(SqlServer.Query(Sql, Args))
    End Function

    ' Splits each value slot at its first "=" into column and SQL value text. A later slot for the
    ' same column replaces an earlier one; an empty value is NULL.
    Private Shared Function ReadSlots(ByVal Values As Object, Optional ByVal Table As Object = Nothing) As List(Of String())
        Dim slots As New List(Of String())
        Dim seen As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        If Values Is Nothing OrElse Not TypeOf Values Is Array Then Return slots
        For Each v As Object In CType(Values, Array)
            Dim s As String = AsText(v)
            Dim eq As Integer = s.IndexOf("="c)
            If eq > 0 Then
                Dim col As String = s.Substring(0, eq).Trim()
                Dim val As String = s.Substring(eq + 1).Trim()
                If val = "" Then val = "NULL"
                If val = "''" AndAlso Table IsNot Nothing Then val = EmptyTextAs(CStr(Table), col)
                If seen.ContainsKey(col) Then
                    slots(seen(col)) = New String() {col, val}
                Else
                    seen.Add(col, slots.Count)
                    slots.Add(New String() {col, val})
                End If
            End If
        Next
        Return slots
    End Function

    ' SQL Server stores '' in a number column as 0 and in a date column as 1900-01-01; PostgreSQL refuses it.
    Private Shared Function EmptyTextAs(ByVal Table As String, ByVal Column As String) As String
        Dim kind As String = AsText(SqlServer.Scalar("SELECT data_type FROM information_schema.columns WHERE table_name = lower(@p0) AND column_name = lower(@p1)", Trim(Table), Column))
        If kind Like "*int*" OrElse kind = "numeric" OrElse kind = "real" OrElse kind = "double precision" Then Return "0"
        If kind Like "timestamp*" OrElse kind = "date" Then Return "'1900-01-01'"
        Return "''"
    End Function

#End Region

#Region " Trial and licence "

    ''' <summary>
    ''' True once the 90-day trial that starts at EAConfiguration.InstallTime (the moment the database
    ''' was created) has passed. A key typed on the Licensing page is stored but cannot be verified
    ''' here, so it does not end the trial. A missing configuration row or install time counts as run out.
    ''' </summary>
    Protected Function LicenceExpired() As Boolean
        Dim v As Object = SqlServer.Scalar("SELECT CASE " & _
            "WHEN InstallTime IS NOT NULL AND localtimestamp < InstallTime + CAST(@p0 AS integer) * interval '1 day' THEN 0 ELSE 1 END " & _
            "FROM EAConfiguration WHERE ConfigurationID = 1", TrialDays)
        If v Is Nothing OrElse IsDBNull(v) Then Return True
        Return CInt(v) = 1
    End Function

#End Region

#Region " Permissions and logins "

    ''' <summary>
    ''' True when AgentID belongs to an active group holding PermissionType (Read, Create, Modify,
    ''' Delete, Approval) on EAModule. LDAP logins arrive as "LDAP-Agent" / "LDAP-Contact".
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As Object, ByVal PermissionType As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim n As Object = SqlServer.Scalar("SELECT count(*) FROM GroupMembers m JOIN Groups g ON g.GroupID = m.GroupID " & _
            "JOIN GroupPermissions p ON p.GroupID = m.GroupID WHERE m.AgentID = @p0 AND lower(p.PermissionType) = lower(@p1) " & _
            "AND lower(p.EAModule) = lower(@p2) AND coalesce(g.GroupStatus, '') <> 'Inactive'", Unquote(AgentID), AsText(PermissionType), AsText(EAModule))
        Return CLng(n) > 0
    End Function

    ''' <summary>An administrator is an agent allowed to read the Administration module.</summary>
    Public Function CheckAdminPermission(ByVal AgentID As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CheckPermissions(AgentID, "Read", "Administration")
    End Function

    Public Function GetServerTime() As Date
        Return Now()
    End Function

    ''' <summary>
    ''' Records a login's status. Agents keep it in Agents.Status, with SessionTime set at each login
    ''' (GetLastLoginTime reads it back); contacts and LDAP logins keep one LDAPLogin row, which
    ''' StillLoggedIn reads and Session_End removes.
    ''' </summary>
    Public Function SaveLoginStatus(ByVal LoginID As Object, ByVal Password As Object, ByVal Status As Object, ByVal SessionID As Object, ByVal LoginType As Object, ByVal ParamArray More() As Object) As Boolean
        Dim id As String = AsText(LoginID)
        If AsText(LoginType) = "Agent" Then
            If SqlServer.Execute("UPDATE Agents SET Status = @p0 WHERE AgentID = @p1", AsText(Status), id) > 0 Then
                If AsText(Status) = "Logged In" Then SqlServer.Execute("UPDATE Agents SET SessionTime = localtimestamp WHERE AgentID = @p0", id)
                Return True
            End If
        End If
        If AsText(Status) = "Logged In" Then
            SqlServer.Execute("DELETE FROM LDAPLogin WHERE LDAPLoginID = @p0", id)
            SqlServer.Execute("INSERT INTO LDAPLogin (LDAPLoginID, LoginType, SessionID, Status, SessionTime) VALUES (@p0, @p1, @p2, @p3, localtimestamp)", _
                id, AsText(LoginType), AsText(SessionID), AsText(Status))
        Else
            SqlServer.Execute("UPDATE LDAPLogin SET Status = @p0 WHERE LDAPLoginID = @p1", AsText(Status), id)
        End If
        Return True
    End Function

    ''' <summary>Sets the status ("Logged Out") of an agent, or of an LDAP/contact login.</summary>
    Public Function SaveAgentStatus(ByVal AgentID As Object, ByVal Status As Object, ByVal ParamArray Context() As Object) As Boolean
        SqlServer.Execute("UPDATE Agents SET Status = @p0 WHERE AgentID = @p1", AsText(Status), Unquote(AgentID))
        SqlServer.Execute("UPDATE LDAPLogin SET Status = @p0 WHERE LDAPLoginID = @p1", AsText(Status), Unquote(AgentID))
        Return True
    End Function

    ''' <summary>
    ''' Checks a login's password: "True" when it matches the agent's AgentPassword (or else the
    ''' contact's ContactPassword), "Invalid" when it does not, "False" when there is no such login.
    ''' </summary>
    Public Function getPassword(ByVal LoginID As Object, ByVal Password As Object, ByVal ParamArray Context() As Object) As String
        Dim id As String = AsText(LoginID)
        If id = "" Then Return "False"
        Dim t As DataTable = SqlServer.Query("SELECT AgentPassword FROM Agents WHERE AgentID = @p0", id)
        If t.Rows.Count = 0 Then t = SqlServer.Query("SELECT ContactPassword FROM Contact WHERE ContactID = @p0", id)
        If t.Rows.Count = 0 Then Return "False"
        If IsDBNull(t.Rows(0)(0)) Then Return "Invalid"
        If CStr(t.Rows(0)(0)) = AsText(Password) Then Return "True"
        Return "Invalid"
    End Function

    Public Function ChangePassword(ByVal AgentID As Object, ByVal NewPassword As Object, ByVal ParamArray Context() As Object) As Boolean
        Return SqlServer.Execute("UPDATE Agents SET AgentPassword = @p0 WHERE AgentID = @p1", AsText(NewPassword), Unquote(AgentID)) > 0
    End Function

    Public Function ChangeContactPassword(ByVal ContactID As Object, ByVal NewPassword As Object, ByVal ParamArray Context() As Object) As Boolean
        Return SqlServer.Execute("UPDATE Contact SET ContactPassword = @p0 WHERE ContactID = @p1", AsText(NewPassword), Unquote(ContactID)) > 0
    End Function

#End Region

#Region " Agents "

    ''' <summary>
    ''' True when an agent has this login ID. Biz.aspx passes 0 after the ID; a positive number there
    ''' is the AgentIDInt of the agent being edited, which does not count.
    ''' </summary>
    Public Function checkAgentExists(ByVal AgentID As Object, ByVal ParamArray More() As Object) As Boolean
        Dim self As Long = 0
        If More.Length > 0 AndAlso IsNumeric(More(0)) AndAlso Not TypeOf More(0) Is Boolean Then self = CLng(More(0))
        Return CLng(SqlServer.Scalar("SELECT count(*) FROM Agents WHERE AgentID = @p0 AND AgentIDInt <> @p1", Unquote(AgentID), self)) > 0
    End Function

    ''' <summary>Deletes the agent and its group memberships.</summary>
    Public Function deleteAgent(ByVal AgentID As Object, ByVal ParamArray Context() As Object) As Boolean
        SqlServer.Execute("DELETE FROM GroupMembers WHERE AgentID = @p0", Unquote(AgentID))
        Return SqlServer.Execute("DELETE FROM Agents WHERE AgentID = @p0", Unquote(AgentID)) > 0
    End Function

    ''' <summary>Every agent: AgentID, Name.</summary>
    Public Function getAgentList(ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT AgentID, Name FROM Agents ORDER BY AgentID")
    End Function

    ''' <summary>The groups the agent belongs to: GroupID, GroupName.</summary>
    Public Function getAgentGroupList(ByVal AgentID As Object, ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT g.GroupID, g.GroupName FROM Groups g JOIN GroupMembers m ON m.GroupID = g.GroupID " & _
            "WHERE m.AgentID = @p0 ORDER BY g.GroupName", Unquote(AgentID))
    End Function

    ''' <summary>The permissions the agent holds through its groups: PermissionType, EAModule.</summary>
    Public Function getAgentPermissionList(ByVal AgentID As Object, ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT DISTINCT p.EAModule, p.PermissionType FROM GroupPermissions p JOIN GroupMembers m ON m.GroupID = p.GroupID " & _
            "WHERE m.AgentID = @p0 ORDER BY p.EAModule, p.PermissionType", Unquote(AgentID))
    End Function

    ''' <summary>The states and provinces: State, ShortName.</summary>
    Public Function getStates(ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT State, ShortName FROM States ORDER BY State")
    End Function

    ''' <summary>Every group's name: GroupName.</summary>
    Public Function getGroupNameList(ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT GroupName FROM Groups ORDER BY GroupName")
    End Function

#End Region

#Region " Record locks "

    ''' <summary>
    ''' Takes the lock on a module's record for LoginID. False when the record is already locked (by
    ''' anyone, the caller included). Modules whose EAModule.RecordLocking is "Disabled" always give
    ''' True and take no lock.
    ''' </summary>
    Public Function getRecordLock(ByVal RecordID As Object, ByVal LoginID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        If Not IsNumeric(RecordID) Then Return False
        If LockingDisabled(EAModule) Then Return True
        Return SqlServer.Execute("INSERT INTO RecordLock (EAModule, EAModuleID, LockOwner, LockTime) SELECT CAST(@p0 AS varchar), CAST(@p1 AS integer), @p2, localtimestamp " & _
            "WHERE NOT EXISTS (SELECT 1 FROM RecordLock WHERE EAModule = @p0 AND EAModuleID = @p1)", AsText(EAModule), CLng(RecordID), Unquote(LoginID)) > 0
    End Function

    ''' <summary>The owner of the lock on a module's record, or "False" when it is not locked.</summary>
    Public Function checkRecordLock(ByVal RecordID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As String
        If Not IsNumeric(RecordID) Then Return "False"
        Dim owner As Object = SqlServer.Scalar("SELECT LockOwner FROM RecordLock WHERE EAModule = @p0 AND EAModuleID = @p1 ORDER BY LockTime", AsText(EAModule), CLng(RecordID))
        If owner Is Nothing OrElse IsDBNull(owner) Then Return "False"
        Return CStr(owner)
    End Function

    ''' <summary>Releases the lock on a module's record.</summary>
    Public Function deleteRecordLock(ByVal RecordID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        If Not IsNumeric(RecordID) Then Return False
        Return SqlServer.Execute("DELETE FROM RecordLock WHERE EAModule = @p0 AND EAModuleID = @p1", AsText(EAModule), CLng(RecordID)) > 0
    End Function

    Private Shared Function LockingDisabled(ByVal EAModule As Object) As Boolean
        Dim v As Object = SqlServer.Scalar("SELECT RecordLocking FROM EAModule WHERE EAModule = @p0", AsText(EAModule))
        Return Not v Is Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v) = "Disabled"
    End Function

#End Region

#Region " Criteria, notifications and SLAs "

    ''' <summary>
    ''' True when Criteria is a where clause that runs against the module's table(s); the admin pages
    ''' use it to check what is typed before saving it.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As Object, ByVal Criteria As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim sql As String = "SELECT count(*) FROM " & AsText(EAModule)
        If Trim(AsText(Criteria)) <> "" Then sql &= " WHERE " & AsText(Criteria)
        Try
            SqlServer.Scalar(sql)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the enabled Notifications of the module against the saved record. For each one whose
    ''' NotificationCriteria the record meets, it works out NotifyWho ($AssignedTo$, $AssignedToGroup$,
    ''' $Manager$, $Submitter$, $ContactEMail$, $Approver$, $GroupManager$, $GroupLead$,
    ''' $Implementor$, $ImplementorGroup$, the -MessageBoard forms, or plain addresses and login IDs),
    ''' fills $Column$ keywords in the subject and body from the record, sends the mail through the
    ''' SMTP server of the first EMailSettings row, posts message-board entries to WhiteBoard and
    ''' writes a NotificationAudit row per address. True when at least one notification applied.
    ''' </summary>
    Public Function CheckNotificationCriteria(ByVal RecordID As Object, ByVal LoginID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim applied As Boolean = False
        Dim rules As DataTable = SqlServer.Query("SELECT NotificationID, NotificationCriteria, NotifyWho, EMailSubject, EMailBody FROM Notifications " & _
            "WHERE EAModule = @p0 AND upper(Enabled) = 'TRUE' ORDER BY NotificationID", AsText(EAModule))
        For Each rule As DataRow In rules.Rows
            Dim rec As DataRow = Nothing
            Try
                rec = ModuleRecord(EAModule, RecordID, FieldText(rule, "NotificationCriteria"))
            Catch
                rec = Nothing
            End Try
            If Not rec Is Nothing Then
                applied = True
                Dim subject As String = FillKeywords(FieldText(rule, "EMailSubject"), rec)
                Dim body As String = FillKeywords(FieldText(rule, "EMailBody"), rec)
                Dim addresses As New List(Of String)
                Dim boards As New List(Of String)
                For Each token As String In FieldText(rule, "NotifyWho").Split(New Char() {";"c, ","c})
                    ResolveRecipient(Trim(token), rec, addresses, boards)
                Next
                For Each board As String In boards
                    SqlServer.Execute("INSERT INTO WhiteBoard (AgentID, Message, Status, PostingDate) VALUES (@p0, @p1, @p2, localtimestamp)", Unquote(LoginID), subject, board)
                Next
                For Each address As String In addresses
                    Dim sent As Object = DBNull.Value
                    If SendMail(address, subject, body) Then sent = Now()
                    SqlServer.Execute("INSERT INTO NotificationAudit (NotificationID, NotificationDate, Agent, EMailAddress, EMailSentDate, EAModule, EAModuleID) " & _
                        "VALUES (@p0, localtimestamp, @p1, @p2, @p3, @p4, @p5)", rule("NotificationID"), Unquote(LoginID), address, sent, AsText(EAModule), CLng(RecordID))
                Next
            End If
        Next
        Return applied
    End Function

    ''' <summary>
    ''' Starts and stops the SLA measurements of a saved record. For each enabled SLA of the module
    ''' (inside its SLAStartDate..SLAEndDate window): a record that meets SLAStartCriteria, and not
    ''' SLAEndCriteria, with no open measurement opens one in SLAMeasurement; an open measurement
    ''' whose record meets SLAEndCriteria is closed with its elapsed minutes. True when the record
    ''' falls under at least one SLA.
    ''' </summary>
    Public Function checkSLA(ByVal RecordID As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        If Not IsNumeric(RecordID) Then Return False
        Dim found As Boolean = False
        Dim slas As DataTable = SqlServer.Query("SELECT SLAName, SLAStartCriteria, SLAEndCriteria FROM SLA WHERE EAModule = @p0 AND upper(Enabled) = 'TRUE' " & _
            "AND (SLAStartDate IS NULL OR SLAStartDate <= localtimestamp) AND (SLAEndDate IS NULL OR SLAEndDate >= localtimestamp) ORDER BY SLAID", AsText(EAModule))
        For Each sla As DataRow In slas.Rows
            Try
                Dim name As String = FieldText(sla, "SLAName")
                Dim open As Object = SqlServer.Scalar("SELECT SLAMeasurementID FROM SLAMeasurement WHERE SLAName = @p0 AND EAModule = @p1 AND EAModuleID = @p2 AND SLAEndDate IS NULL", _
                    name, AsText(EAModule), CLng(RecordID))
                Dim ended As Boolean = Trim(FieldText(sla, "SLAEndCriteria")) <> "" AndAlso Not ModuleRecord(EAModule, RecordID, FieldText(sla, "SLAEndCriteria")) Is Nothing
                If Not open Is Nothing AndAlso Not IsDBNull(open) Then
                    found = True
                    If ended Then
                        SqlServer.Execute("UPDATE SLAMeasurement SET SLAEndDate = localtimestamp, " & _
                            "SLAMeasurement = round(CAST(extract(epoch FROM localtimestamp - SLAStartDate) AS numeric) / 60, 2) WHERE SLAMeasurementID = @p0", open)
                    End If
                ElseIf Not ended AndAlso Not ModuleRecord(EAModule, RecordID, FieldText(sla, "SLAStartCriteria")) Is Nothing Then
                    found = True
                    SqlServer.Execute("INSERT INTO SLAMeasurement (SLAName, EAModule, EAModuleID, SLAStartDate) VALUES (@p0, @p1, @p2, localtimestamp)", _
                        name, AsText(EAModule), CLng(RecordID))
                End If
            Catch
                ' An SLA whose criteria do not run against the module is skipped.
            End Try
        Next
        Return found
    End Function

    ' The module's record RecordID when it meets Criteria, else Nothing. EAModule is a table, or two
    ' ("Approval, Change"): the first holds the record and is tied to the second by EAModuleID
    ' (by <Second>ID for a Worklog table). The ID column is EAModule.EAModuleIDColumn, else <Table>ID.
    Private Shared Function ModuleRecord(ByVal EAModule As Object, ByVal RecordID As Object, ByVal Criteria As String) As DataRow
        If Not IsNumeric(RecordID) Then Return Nothing
        Dim tables() As String = AsText(EAModule).Split(","c)
        Dim first As String = Trim(tables(0))
        Dim sql As String = "SELECT " & first & ".* FROM " & AsText(EAModule) & " WHERE " & first & "." & ModuleIDColumn(first) & " = @p0"
        If tables.Length > 1 Then
            Dim second As String = Trim(tables(1))
            If first.EndsWith("Worklog", StringComparison.OrdinalIgnoreCase) Then
                sql &= " AND " & first & "." & ModuleIDColumn(second) & " = " & second & "." & ModuleIDColumn(second)
            Else
                sql &= " AND " & first & ".EAModuleID = " & second & "." & ModuleIDColumn(second) & " AND " & first & ".EAModule = '" & Replace(second, "'", "''") & "'"
            End If
        End If
        If Trim(Criteria) <> "" Then sql &= " AND (" & Criteria & ")"
        Dim t As DataTable = SqlServer.Query(sql, CLng(RecordID))
        If t.Rows.Count = 0 Then Return Nothing
        Return t.Rows(0)
    End Function

    Private Shared Function ModuleIDColumn(ByVal Table As String) As String
        Dim v As Object = SqlServer.Scalar("SELECT EAModuleIDColumn FROM EAModule WHERE lower(EAModule) = lower(@p0)", Table)
        If Not v Is Nothing AndAlso Not IsDBNull(v) AndAlso Trim(CStr(v)) <> "" Then Return Trim(CStr(v))
        Return Table & "ID"
    End Function

    ' Adds the addresses (and message-board agent IDs) one NotifyWho entry stands for.
    Private Shared Sub ResolveRecipient(ByVal Token As String, ByVal Rec As DataRow, ByVal Addresses As List(Of String), ByVal Boards As List(Of String))
        If Token = "" Then Exit Sub
        Dim key As String = Token.ToUpperInvariant()
        Dim board As Boolean = key.EndsWith("-MESSAGEBOARD$")
        If board Then key = key.Replace("-MESSAGEBOARD$", "$")
        Dim ids As New List(Of String)
        Select Case key
            Case "$ASSIGNEDTO$" : ids.Add(FieldText(Rec, "AssignedTo"))
            Case "$ASSIGNEDTOGROUP$" : ids.AddRange(MembersOf(FieldText(Rec, "AssignedToGroup")))
            Case "$IMPLEMENTOR$" : ids.Add(FieldText(Rec, "Implementor"))
            Case "$IMPLEMENTORGROUP$" : ids.AddRange(MembersOf(FieldText(Rec, "ImplementorGroup")))
            Case "$SUBMITTER$" : ids.Add(FieldText(Rec, "Submitter"))
            Case "$APPROVER$" : ids.Add(FieldText(Rec, "Approver"))
            Case "$CONTACT$" : ids.Add(FieldText(Rec, "ContactID"))
            Case "$MANAGER$"
                If FieldText(Rec, "Manager") <> "" Then
                    ids.Add(FieldText(Rec, "Manager"))
                Else
                    ids.Add(AsText(SqlServer.Scalar("SELECT Manager FROM Agents WHERE AgentID = @p0", FieldText(Rec, "AssignedTo"))))
                End If
            Case "$GROUPMANAGER$", "$GROUPLEAD$"
                Dim group As String = FieldText(Rec, "AssignedToGroup")
                If group = "" Then group = FieldText(Rec, "ImplementorGroup")
                Dim col As String = If(key = "$GROUPLEAD$", "GroupLead", "Manager")
                ids.Add(AsText(SqlServer.Scalar("SELECT " & col & " FROM Groups WHERE GroupName = @p0", group)))
            Case "$CONTACTEMAIL$"
                If FieldText(Rec, "ContactEMail") <> "" Then
                    Addresses.Add(FieldText(Rec, "ContactEMail"))
                Else
                    ids.Add(FieldText(Rec, "ContactID"))
                End If
            Case Else
                If Token.Contains("@") Then Addresses.Add(Token) Else ids.Add(Token)
        End Select
        For Each id As String In ids
            If Trim(id) <> "" Then
                If board Then
                    Boards.Add(Trim(id))
                Else
                    Dim mail As String = LoginEMail(Trim(id))
                    If mail <> "" AndAlso Not Addresses.Contains(mail) Then Addresses.Add(mail)
                End If
            End If
        Next
    End Sub

    Private Shared Function MembersOf(ByVal GroupName As String) As List(Of String)
        Dim ids As New List(Of String)
        For Each r As DataRow In SqlServer.Query("SELECT m.AgentID FROM GroupMembers m JOIN Groups g ON g.GroupID = m.GroupID WHERE g.GroupName = @p0", GroupName).Rows
            ids.Add(AsText(r(0)))
        Next
        Return ids
    End Function

    ' The address of an agent (unless its NotificationMethod is None), else of a contact.
    Private Shared Function LoginEMail(ByVal ID As String) As String
        Dim t As DataTable = SqlServer.Query("SELECT EMailAddress, NotificationMethod FROM Agents WHERE AgentID = @p0", ID)
        If t.Rows.Count > 0 Then
            If AsText(t.Rows(0)(1)) = "None" Then Return ""
            Return Trim(AsText(t.Rows(0)(0)))
        End If
        Return Trim(AsText(SqlServer.Scalar("SELECT EMail FROM Contact WHERE ContactID = @p0", ID)))
    End Function

    ' Replaces each $Column$ of the record in Text with the column's value.
    Private Shared Function FillKeywords(ByVal Value As String, ByVal Rec As DataRow) As String
        For Each c As DataColumn In Rec.Table.Columns
            Value = Regex.Replace(Value, Regex.Escape("$" & c.ColumnName & "$"), AsText(Rec(c)).Replace("$", "$$"), RegexOptions.IgnoreCase)
        Next
        Return Value
    End Function

    ''' <summary>
    ''' Sends one mail through the first EMailSettings row: its SMTPServer (else the web.config appSetting
    ''' "SmtpServer", else 127.0.0.1) on the port of the appSetting "SmtpPort" (2525 when unset), or
    ''' into its PickupDirectory for "SMTP-Pickup".
    ''' False when the mail could not be handed over.
    ''' </summary>
    Protected Shared Function SendMail(ByVal Address As String, ByVal Subject As String, ByVal Body As String) As Boolean
        Try
            Dim t As DataTable = SqlServer.Query("SELECT DeliveryMethod, SMTPServer, PickupDirectory, FromEMailAddress FROM EMailSettings ORDER BY EMailSettingsID")
            If t.Rows.Count = 0 Then Return False
            Dim s As DataRow = t.Rows(0)
            Dim port As Integer = 2525
            If IsNumeric(ConfigurationManager.AppSettings("SmtpPort")) Then port = CInt(ConfigurationManager.AppSettings("SmtpPort"))
            Dim host As String = Trim(FieldText(s, "SMTPServer"))
            If host = "" Then host = Trim(AsText(ConfigurationManager.AppSettings("SmtpServer")))
            If host = "" Then host = "127.0.0.1"
            Dim from As String = Trim(FieldText(s, "FromEMailAddress"))
            If from = "" Then from = "biz@localhost"
            Using message As New MailMessage(from, Address, Subject, Body), client As New SmtpClient(host, port)
                message.IsBodyHtml = Body.IndexOf("<html", StringComparison.OrdinalIgnoreCase) >= 0
                If FieldText(s, "DeliveryMethod") = "SMTP-Pickup" AndAlso Trim(FieldText(s, "PickupDirectory")) <> "" Then
                    client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                    client.PickupDirectoryLocation = Trim(FieldText(s, "PickupDirectory"))
                End If
                client.Send(message)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region " Helpers "

    ' Text of a value; Nothing, DBNull and omitted arguments are "".
    Protected Shared Function AsText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) OrElse TypeOf Value Is System.Reflection.Missing Then Return ""
        Return CStr(Value)
    End Function

    ' A login ID as stored: most callers double its quotes for SQL text (O''Neil), some do not.
    Protected Shared Function Unquote(ByVal Value As Object) As String
        Return Replace(AsText(Value), "''", "'")
    End Function

    Private Shared Function IsClauseText(ByVal Value As Object) As Boolean
        Return TypeOf Value Is String AndAlso Trim(CStr(Value)) <> "" AndAlso Not IsNumeric(Value)
    End Function

    Protected Shared Function FieldText(ByVal Row As DataRow, ByVal Name As String) As String
        If Not Row.Table.Columns.Contains(Name) Then Return ""
        Return AsText(Row(Name))
    End Function

#End Region

End Class

''' <summary>The same engine under the other ProgId the pages use for it.</summary>
<ProgId("BeldaLia.biz")>
Public Class EasyAccessBizAlias
    Inherits EasyAccessBiz
End Class

''' <summary>BizClass.NET: the engine with EAGet, EASelect, EASPGet and getAssignToGroup giving a DataSet.</summary>
<ProgId("BizClass.NET")>
Public Class BizClassNET
    Inherits EasyAccessBiz

    Protected Overrides Function Wrap(ByVal Table As DataTable) As Object
        Dim ds As New DataSet()
        ds.Tables.Add(Table)
        Return ds
    End Function
End Class

''' <summary>BizClass.NET under the other ProgId the Selriro pages use for it.</summary>
<ProgId("SelriroClass.NET")>
Public Class SelriroClassNET
    Inherits BizClassNET
End Class

''' <summary>EasyAccess.bizPermission: CheckPermissions(agent, permission, module), no context.</summary>
<ProgId("EasyAccess.bizPermission")>
Public Class BizPermission
    Public Function CheckPermissions(ByVal AgentID As Object, ByVal PermissionType As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        Return New EasyAccessBiz().CheckPermissions(AgentID, PermissionType, EAModule)
    End Function
End Class

''' <summary>BizDataSet: CheckCriteria(module, criteria, context).</summary>
<ProgId("BizDataSet")>
Public Class BizDataSet
    Public Function CheckCriteria(ByVal EAModule As Object, ByVal Criteria As Object, ByVal ParamArray Context() As Object) As Boolean
        Return New EasyAccessBiz().CheckCriteria(EAModule, Criteria)
    End Function
End Class
