' Stand-in for System.Data.OleDb.OleDbDataAdapter, whose Fill(DataSet, ADODB recordset, table name)
' the pages use to turn a recordset into a DataSet for their grids. Mono's OleDb throws
' NotImplementedException on every call; this class, compiled into Biz.dll, takes precedence over it.
' Like the real one it is a Component (the pages call Dispose).

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Inherits System.ComponentModel.Component

        Public Sub New()
        End Sub

        ' Copies the recordset's rows, from its current row to the end as ADO does, into the DataSet
        ' table srcTable (made with the recordset's columns when absent). Returns the number of rows.
        Public Function Fill(ByVal dataSet As DataSet, ByVal adodbRecordSet As Object, ByVal srcTable As String) As Integer
            Dim rs As Global.ADODB.Recordset = adodbRecordSet
            Dim target As DataTable = dataSet.Tables(srcTable)
            If target Is Nothing Then
                target = rs.Table.Clone()
                target.TableName = srcTable
                dataSet.Tables.Add(target)
            End If
            For Each column As DataColumn In rs.Table.Columns
                If Not target.Columns.Contains(column.ColumnName) Then target.Columns.Add(column.ColumnName, column.DataType)
            Next
            Dim count As Integer = 0
            While Not rs.EOF
                target.ImportRow(rs.Table.Rows(rs.Position))
                rs.MoveNext()
                count += 1
            End While
            Return count
        End Function

    End Class

End Namespace
