Partial Public Class DataSet1
End Class
