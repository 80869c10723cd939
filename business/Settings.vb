' The business methods of the administration, settings and the user's own pages.
Partial Public Class EasyAccessBiz

#Region " Record lock policy "

    ''' <summary>
    ''' The record lock policy (RecordLocking.aspx): one row with RecordLocking ("TRUE"/"FALSE") and
    ''' LockTimeout (minutes).
    ''' </summary>
    Public Function getRecordLockConfiguration(ByVal ParamArray Context() As Object) As Object
        Return GetRecordset("SELECT RecordLocking, LockTimeout FROM RecordLockConfiguration WHERE RecordLockConfigurationID = 1")
    End Function

    ''' <summary>
    ''' Saves the record lock policy: Values(0) the enabled flag ("TRUE"/"FALSE"), Values(1) the timeout
    ''' in minutes, as the page typed it. Returns "True" once stored.
    ''' </summary>
    Public Function saveRecordLockConfiguration(ByVal Values As Object, ByVal ParamArray Context() As Object) As String
        Dim v As Array = CType(Values, Array)
        SqlServer.Execute("INSERT INTO RecordLockConfiguration (RecordLockConfigurationID, RecordLocking, LockTimeout) VALUES (1, @p0, @p1) " & _
            "ON CONFLICT (RecordLockConfigurationID) DO UPDATE SET RecordLocking = EXCLUDED.RecordLocking, LockTimeout = EXCLUDED.LockTimeout", _
            AsText(v.GetValue(0)), AsText(v.GetValue(1)))
        Return "True"
    End Function

#End Region

End Class
