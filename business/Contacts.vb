' Business-layer methods of the contact pages: Contact, LDAPContact.
' A contact's login is its ContactID; contacts are members of group 4 (saveGroupMember on save).

Partial Public Class EasyAccessBiz

    ''' <summary>
    ''' True when a contact with this ContactID exists. Contact.SaveButton hands the ID quoted for SQL
    ''' (' doubled), LDAPContact.SaveButton as typed; both come down to the same text.
    ''' </summary>
    Public Function checkContactIDExists(ByVal ContactID As Object, ByVal ParamArray Context() As Object) As Boolean
        Dim n As Object = SqlServer.Scalar("SELECT count(*) FROM Contact WHERE ContactID = @p0", Unquote(ContactID))
        Return n IsNot Nothing AndAlso Not IsDBNull(n) AndAlso CLng(n) > 0
    End Function

    ''' <summary>
    ''' Deletes the contact with this ContactID and its contact-group membership. The pages delete the
    ''' contact's attachments, attributes and journal entries themselves. Returns the rows deleted.
    ''' </summary>
    Public Function deleteContact(ByVal ContactID As Object, ByVal ParamArray Context() As Object) As Object
        Dim id As String = Unquote(ContactID)
        SqlServer.Execute("DELETE FROM GroupMembers WHERE GroupID = 4 AND AgentID = @p0", id)
        Return SqlServer.Execute("DELETE FROM Contact WHERE ContactID = @p0", id)
    End Function

End Class
