' The administration pages' own methods: groups, their members and permissions.
' Tables: Groups, GroupMembers, GroupPermissions (db/01-core.sql), columns added in
' db/13-administration.sql. The pages pass login IDs with their quotes doubled for SQL text; Unquote
' undoes that and the values are bound as @p0.. parameters.

Partial Public Class EasyAccessBiz

#Region " Groups "

    ''' <summary>
    ''' True when another group already has this name: GroupID is the group being edited (0 for a
    ''' new one), which does not count. Names compare without regard to case.
    ''' </summary>
    Public Function checkGroupExists(ByVal GroupName As Object, ByVal GroupID As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CInt(SqlServer.Scalar("SELECT count(*) FROM Groups WHERE lower(GroupName) = lower(@p0) AND GroupID <> @p1", _
            Trim(AsText(GroupName)), CLng(Val(AsText(GroupID))))) > 0
    End Function

    ''' <summary>Deletes the group with its members and permissions.</summary>
    Public Function deleteGroup(ByVal GroupID As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim id As Long = CLng(Val(AsText(GroupID)))
        SqlServer.Execute("DELETE FROM GroupMembers WHERE GroupID = @p0", id)
        SqlServer.Execute("DELETE FROM GroupPermissions WHERE GroupID = @p0", id)
        Return SqlServer.Execute("DELETE FROM Groups WHERE GroupID = @p0", id) > 0
    End Function

    ''' <summary>True when the login (agent or contact) is a member of the group GroupID.</summary>
    Public Function checkAgentMemberExists(ByVal AgentID As Object, ByVal GroupID As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CInt(SqlServer.Scalar("SELECT count(*) FROM GroupMembers WHERE GroupID = @p0 AND AgentID = @p1", _
            CLng(Val(AsText(GroupID))), Unquote(AgentID))) > 0
    End Function

    ''' <summary>Values = (GroupID, AgentID): removes the member from the group.</summary>
    Public Function deleteGroupMember(ByVal Values As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim v As Array = CType(Values, Array)
        Return SqlServer.Execute("DELETE FROM GroupMembers WHERE GroupID = @p0 AND AgentID = @p1", _
            CLng(Val(AsText(v.GetValue(0)))), Unquote(v.GetValue(1))) > 0
    End Function

    ''' <summary>True when the group holds PermissionType on EAModule.</summary>
    Public Function checkGroupPermissionExists(ByVal GroupID As Object, ByVal PermissionType As Object, ByVal EAModule As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CInt(SqlServer.Scalar("SELECT count(*) FROM GroupPermissions WHERE GroupID = @p0 AND PermissionType = @p1 AND EAModule = @p2", _
            CLng(Val(AsText(GroupID))), Trim(Unquote(PermissionType)), Trim(Unquote(EAModule)))) > 0
    End Function

    ''' <summary>Values = (GroupID, PermissionType, EAModule): takes the permission from the group.</summary>
    Public Function deleteGroupPermission(ByVal Values As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim v As Array = CType(Values, Array)
        Return SqlServer.Execute("DELETE FROM GroupPermissions WHERE GroupID = @p0 AND PermissionType = @p1 AND EAModule = @p2", _
            CLng(Val(AsText(v.GetValue(0)))), Trim(Unquote(v.GetValue(1))), Trim(Unquote(v.GetValue(2)))) > 0
    End Function

#End Region

End Class
