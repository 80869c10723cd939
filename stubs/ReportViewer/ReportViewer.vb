' Stand-in for Microsoft.Reporting.WebForms.ReportViewer (Microsoft Report Viewer, local mode), which
' is not available for Mono. Only the members the pages call: Reset, LocalReport with DataSources,
' DisplayName, ReportPath and Refresh, and ReportDataSource(name, value). The .rdlc file named by
' ReportPath is not interpreted: the viewer renders the DisplayName as a heading and each data
' source's table as a plain HTML table.

Namespace Global.Microsoft.Reporting.WebForms

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object

        Public Sub New(ByVal name As String, ByVal dataSourceValue As Object)
            Me.Name = name
            Me.Value = dataSourceValue
        End Sub
    End Class

    Public Class ReportDataSourceCollection
        Inherits System.Collections.ObjectModel.Collection(Of ReportDataSource)
    End Class

    Public Class LocalReport
        Public ReadOnly Property DataSources As New Global.Microsoft.Reporting.WebForms.ReportDataSourceCollection
        Public Property DisplayName As String = ""
        Public Property ReportPath As String = ""

        ''' <summary>
        ''' Does nothing in this stub, whereas Report Viewer's Refresh reprocesses the local report;
        ''' this viewer reads its data sources afresh at every render.
        ''' </summary>
        Public Sub Refresh()
        End Sub
    End Class

    Public Class ReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Private mLocalReport As New Global.Microsoft.Reporting.WebForms.LocalReport

        Public Sub New()
            MyBase.New(System.Web.UI.HtmlTextWriterTag.Div)
        End Sub

        Public ReadOnly Property LocalReport As Global.Microsoft.Reporting.WebForms.LocalReport
            Get
                Return mLocalReport
            End Get
        End Property

        Public Sub Reset()
            mLocalReport = New Global.Microsoft.Reporting.WebForms.LocalReport
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
            If mLocalReport.DataSources.Count = 0 Then Exit Sub
            writer.Write("<h3 class=""ReportName"">" & HttpUtility.HtmlEncode(mLocalReport.DisplayName) & "</h3>")
            For Each ds As Global.Microsoft.Reporting.WebForms.ReportDataSource In mLocalReport.DataSources
                Dim table As System.Data.DataTable = TryCast(ds.Value, System.Data.DataTable)
                If TypeOf ds.Value Is System.Data.DataView Then table = CType(ds.Value, System.Data.DataView).ToTable()
                writer.Write("<table class=""ReportData"" title=""" & HttpUtility.HtmlAttributeEncode(ds.Name) & """ border=""1"">")
                If table IsNot Nothing Then
                    writer.Write("<tr>")
                    For Each col As System.Data.DataColumn In table.Columns
                        writer.Write("<th>" & HttpUtility.HtmlEncode(col.ColumnName) & "</th>")
                    Next
                    writer.Write("</tr>")
                    For Each row As System.Data.DataRow In table.Rows
                        writer.Write("<tr>")
                        For Each item As Object In row.ItemArray
                            writer.Write("<td>" & HttpUtility.HtmlEncode(Convert.ToString(item)) & "</td>")
                        Next
                        writer.Write("</tr>")
                    Next
                End If
                writer.Write("</table>")
            Next
        End Sub
    End Class

End Namespace
