' Business-layer methods only the requisition pages call.
Partial Public Class EasyAccessBiz

    ' The requisition search's contact list: FirstName and LastName of the contacts matching Where
    ' (a Contact login sees only itself, "ContactID = '...'"; an agent passes "1=1").
    Public Function getSearchcboFindContactName(ByVal Where As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT ContactID, FirstName, LastName FROM Contact WHERE " & WhereText(Where) & " ORDER BY FirstName, LastName")
    End Function

End Class
