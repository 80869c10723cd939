Imports System.Data

''' <summary>
''' Business-layer methods only the service-request pages call: the request
''' templates' record (an Incident row, its ID negative for a template) and its removal.
''' </summary>
Partial Public Class EasyAccessBiz

    ''' <summary>The Incident row with this ID (a template's ID is negative), as a recordset.</summary>
    Public Function getIncident(ByVal IncidentID As Object, ByVal ParamArray Context() As Object) As Object
        Return Wrap(SqlServer.Query("SELECT * FROM Incident WHERE IncidentID = @p0", CInt(Val(AsText(IncidentID)))))
    End Function

    ''' <summary>
    ''' Deletes an incident (or request template) with its custom fields, worklog, attachment rows
    ''' and record lock. True when the incident row was there.
    ''' </summary>
    Public Function deleteIncident(ByVal IncidentID As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim id As Integer = CInt(Val(AsText(IncidentID)))
        SqlServer.Execute("DELETE FROM Attribute WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)
        SqlServer.Execute("DELETE FROM IncidentWorkLog WHERE IncidentID = @p0", id)
        SqlServer.Execute("DELETE FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)
        SqlServer.Execute("DELETE FROM RecordLock WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)
        Return SqlServer.Execute("DELETE FROM Incident WHERE IncidentID = @p0", id) > 0
    End Function

End Class
