' The business-layer methods only the asset and component pages call: read an asset,
' delete an asset, its components or a component.
' Where clauses come from the pages as SQL text (given SQL, used as is); ids go in as parameters.

Partial Public Class EasyAccessBiz

    ''' <summary>The Asset rows that meet Where (e.g. "AssetID = 12"), all columns, as a recordset.</summary>
    Public Function getAsset(ByVal Where As Object, ByVal ParamArray Context() As Object) As ADODB.Recordset
        Dim sql As String = "SELECT * FROM Asset"
        If Trim(AsText(Where)) <> "" Then sql &= " WHERE " & CStr(Where)
        Return GetRecordset(sql & " ORDER BY AssetID")
    End Function

    ''' <summary>
    ''' Deletes the asset row with this AssetID (the page removes its child rows and files itself).
    ''' True when a row was deleted.
    ''' </summary>
    Public Function DeleteAsset(ByVal AssetID As Object, ByVal ParamArray Context() As Object) As Boolean
        If Not IsNumeric(AssetID) Then Return False
        Return SqlServer.Execute("DELETE FROM Asset WHERE AssetID = @p0", CInt(AssetID)) > 0
    End Function

    ''' <summary>
    ''' Deletes the components that meet Where: the asset's components when the asset is deleted
    ''' ("ComponentAssetID = 'PC-1'"), or one component ("ComponentID = 7"). Templates (ComponentID
    ''' below 0) are kept. True when the where clause was run.
    ''' </summary>
    Public Function deleteAssetComponent(ByVal Where As Object, ByVal ParamArray Context() As Object) As Boolean
        If Trim(AsText(Where)) = "" Then Return False
        SqlServer.Execute("DELETE FROM Component WHERE ComponentID > 0 AND (" & CStr(Where) & ")")
        Return True
    End Function

    ''' <summary>
    ''' Deletes the component row with this ComponentID (the page removes its finance, attribute,
    ''' association and attachment rows itself). True when a row was deleted.
    ''' </summary>
    Public Function DeleteComponent(ByVal ComponentID As Object, ByVal ParamArray Context() As Object) As Boolean
        If Not IsNumeric(ComponentID) Then Return False
        Return SqlServer.Execute("DELETE FROM Component WHERE ComponentID = @p0", CInt(ComponentID)) > 0
    End Function

End Class
