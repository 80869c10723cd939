' The business-layer methods only the Problem and KnownError pages call.
Partial Public Class EasyAccessBiz

    ''' <summary>
    ''' True when a contact with this first name, last name and phone is already recorded, so that the
    ''' Problem page's AutoSaveContact does not add it twice. The names arrive with their quotes
    ''' doubled for SQL text; the phone does not.
    ''' </summary>
    Public Function checkContactExists(ByVal FirstName As Object, ByVal LastName As Object, ByVal Phone As Object, ByVal ParamArray Context() As Object) As Boolean
        Return CLng(SqlServer.Scalar("SELECT count(*) FROM Contact WHERE lower(FirstName) = lower(@p0) AND lower(LastName) = lower(@p1) " & _
            "AND coalesce(Phone, '') = @p2", Unquote(FirstName), Unquote(LastName), AsText(Phone))) > 0
    End Function

    ''' <summary>
    ''' The contact with this ContactID (quotes doubled for SQL text), all its columns: the Problem page's
    ''' contact list fills the form from FirstName, LastName, Phone, EMail, StreetAddress, City, StateProv,
    ''' PCode and CompanyName (Change and Task pages call it the same way).
    ''' </summary>
    Public Function getContact(ByVal ContactID As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM Contact WHERE ContactID = @p0 ORDER BY Contact_ID", Unquote(ContactID))
    End Function

End Class
