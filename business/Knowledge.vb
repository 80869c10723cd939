' The business methods for the knowledge base entries the KB pages (and the problem and known error
' pages that create an entry) read, save and delete.
Partial Public Class EasyAccessBiz

#Region " Knowledge base "

    ''' <summary>The KB statuses (column KBStatus), kept in Status under module 'Knowledgebase'.</summary>
    Public Function getKBStatusList(ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT Status AS KBStatus FROM Status WHERE EAModule = 'Knowledgebase' ORDER BY StatusID")
    End Function

    ''' <summary>One KB entry (all its columns) by KBID.</summary>
    Public Function getKBEntry(ByVal KBID As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Return GetRecordset("SELECT * FROM KnowledgeBase WHERE KBID = @p0", CLng(Val(AsText(KBID))))
    End Function

    ''' <summary>
    ''' Saves a KB entry. Values (quotes doubled by the callers): 0 KBID, 1 status, 2 date, 3 incident ID,
    ''' 4 owner, 5 summary, 6 resolution, 7 details, 8-11 product, version, platform, database, 12 URL,
    ''' 13 "Insert" or "Update". Returns the entry's KBID.
    ''' </summary>
    Public Function saveKBEntry(ByVal Values As Object, ByVal ParamArray Context() As Object) As String
        Dim v(13) As Object
        Dim a As Array = CType(Values, Array)
        For i As Integer = 0 To Math.Min(13, a.Length - 1)
            v(i) = a.GetValue(i)
        Next
        Dim kbDate As Date = Now
        If IsDate(Unquote(v(2))) Then kbDate = CDate(Unquote(v(2)))
        Dim args() As Object = {Trim(Unquote(v(1))), kbDate, Unquote(v(3)), Trim(Unquote(v(4))), Unquote(v(5)), Unquote(v(6)), Unquote(v(7)), _
            Trim(Unquote(v(8))), Trim(Unquote(v(9))), Trim(Unquote(v(10))), Trim(Unquote(v(11))), Unquote(v(12))}
        Dim id As Long = CLng(Val(AsText(v(0))))
        If AsText(v(13)) = "Update" AndAlso id > 0 Then
            Dim u As New List(Of Object)(args)
            u.Add(id)
            SqlServer.Execute("UPDATE KnowledgeBase SET KBStatus = @p0, KBDate = @p1, KBIncidentID = @p2, KBOwner = @p3, KBSummary = @p4, " & _
                "KBResolution = @p5, KBDescription = @p6, KBProduct = @p7, KBVersion = @p8, KBPlatform = @p9, KBDB = @p10, KBURL = @p11 WHERE KBID = @p12", u.ToArray())
            Return CStr(id)
        End If
        Return AsText(SqlServer.Scalar("INSERT INTO KnowledgeBase (KBStatus, KBDate, KBIncidentID, KBOwner, KBSummary, KBResolution, KBDescription, " & _
            "KBProduct, KBVersion, KBPlatform, KBDB, KBURL) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11) RETURNING KBID", args))
    End Function

    ''' <summary>Deletes a KB entry and its keywords and associations. Returns the KBID.</summary>
    Public Function deleteKBEntry(ByVal KBID As Object, ByVal ParamArray Context() As Object) As String
        Dim id As Long = CLng(Val(AsText(KBID)))
        SqlServer.Execute("DELETE FROM KnowledgeBaseKeyWords WHERE KBID = @p0", id)
        SqlServer.Execute("DELETE FROM Association WHERE (EAModule = 'KnowledgeBase' AND EAModuleID = @p0) OR (AssociatedEAModule = 'KnowledgeBase' AND AssociatedEAModuleID = @p0)", id)
        SqlServer.Execute("DELETE FROM KnowledgeBase WHERE KBID = @p0", id)
        Return CStr(id)
    End Function

#End Region

End Class
