' Stand-in for Crystal Reports for .NET (CrystalDecisions.CrystalReports.Engine, CrystalDecisions.Shared,
' CrystalDecisions.Web), which does not exist for Mono. It is a plain renderer with only the members the
' pages call: a report is "loaded" (its file name is kept, the .rpt file is not read), its parameters are
' set, Export writes DiskFileName as a small file naming the report and its parameter values (a one-page
' PDF for PortableDocFormat, plain text otherwise), and CrystalReportViewer renders an HTML block with
' the report name and parameter values.

Namespace Global.CrystalDecisions.Shared

    Public Enum ExportDestinationType
        NoDestination
        DiskFile
    End Enum

    Public Enum ExportFormatType
        NoFormat
        WordForWindows
        Excel
        PortableDocFormat
    End Enum

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
    End Class

    Public Class TableLogOnInfo
        Public Property TableName As String = ""
        Public Property ConnectionInfo As New Global.CrystalDecisions.Shared.ConnectionInfo
    End Class

    Public Class TableLogOnInfos
        Inherits System.Collections.Generic.List(Of TableLogOnInfo)
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String = ""
    End Class

    Public Class ExportOptions
        Public Property DestinationOptions As Object
        Public Property ExportDestinationType As Global.CrystalDecisions.Shared.ExportDestinationType
        Public Property ExportFormatType As Global.CrystalDecisions.Shared.ExportFormatType
    End Class

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits System.Collections.Generic.List(Of Object)

        ' The values as text, comma separated (a discrete value gives its Value).
        Public Overrides Function ToString() As String
            Dim parts As New System.Collections.Generic.List(Of String)
            For Each v As Object In Me
                parts.Add(ParameterText(v))
            Next
            Return String.Join(", ", parts.ToArray())
        End Function

        Friend Shared Function ParameterText(ByVal v As Object) As String
            If TypeOf v Is ParameterDiscreteValue Then v = CType(v, ParameterDiscreteValue).Value
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return CStr(v.ToString())
        End Function
    End Class

    Public Class ParameterField
        Public Property ParameterFieldName As String = ""
        Public Property CurrentValues As New ParameterValues
    End Class

    Public Class ParameterFields
        Inherits System.Collections.Generic.List(Of ParameterField)
    End Class

End Namespace

Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class Table
        Public Property Name As String = ""
        Public Property LogOnInfo As New Global.CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As Global.CrystalDecisions.Shared.TableLogOnInfo)
            ' Only stores the logon info on the table. Crystal Reports uses it to connect to the
            ' table's database when the report runs, which this stub never does.
            Me.LogOnInfo = logOnInfo
        End Sub
    End Class

    Public Class Tables
        Inherits System.Collections.Generic.List(Of Table)
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Global.CrystalDecisions.CrystalReports.Engine.Tables
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Private mFileName As String = ""
        Private mParameters As New System.Collections.Specialized.OrderedDictionary

        Public ReadOnly Property Database As New Global.CrystalDecisions.CrystalReports.Engine.Database
        Public ReadOnly Property ExportOptions As New Global.CrystalDecisions.Shared.ExportOptions

        ' The path given to Load; the report file itself is not read.
        Public ReadOnly Property FileName As String
            Get
                Return mFileName
            End Get
        End Property

        ' The report's file name without its folder, e.g. AgentInformation.rpt.
        Public ReadOnly Property ReportName As String
            Get
                Dim p As String = Replace(mFileName, "\", "/")
                Return Mid(p, InStrRev(p, "/") + 1)
            End Get
        End Property

        Public Sub Load(ByVal filename As String)
            mFileName = filename
            mParameters.Clear()
            Database.Tables.Clear()
            ' After Load the stub's Database holds one table named after the report file, where
            ' Crystal Reports lists the tables the report reads.
            Database.Tables.Add(New Table With {.Name = ReportName})
        End Sub

        Public Sub SetParameterValue(ByVal name As String, ByVal value As Object)
            ' Keeps only the value's text, with Nothing and DBNull as empty, where Crystal Reports
            ' keeps the typed value on the report's parameter field.
            mParameters(name) = Global.CrystalDecisions.Shared.ParameterValues.ParameterText(value)
        End Sub

        ' Parameter name and value pairs as text, in the order they were first set.
        Public Function ParameterList() As System.Collections.Specialized.OrderedDictionary
            Return mParameters
        End Function

        ' The report name and one "name = value" line per parameter.
        Public Function Describe() As String()
            Dim lines As New System.Collections.Generic.List(Of String)
            lines.Add("Report: " & ReportName)
            For Each k As Object In mParameters.Keys
                lines.Add(k & " = " & mParameters(k))
            Next
            Return lines.ToArray()
        End Function

        Public Sub Export()
            Dim opts As Global.CrystalDecisions.Shared.DiskFileDestinationOptions = TryCast(ExportOptions.DestinationOptions, Global.CrystalDecisions.Shared.DiskFileDestinationOptions)
            If opts Is Nothing OrElse opts.DiskFileName = "" Then Throw New InvalidOperationException("No export file name was given.")
            Dim lines() As String = Describe()
            If ExportOptions.ExportFormatType = Global.CrystalDecisions.Shared.ExportFormatType.PortableDocFormat Then
                System.IO.File.WriteAllBytes(opts.DiskFileName, PdfBytes(lines))
            Else
                System.IO.File.WriteAllText(opts.DiskFileName, String.Join(vbCrLf, lines) & vbCrLf)
            End If
        End Sub

        ' A one-page PDF showing the given lines in Helvetica.
        Private Shared Function PdfBytes(ByVal lines() As String) As Byte()
            Dim text As New System.Text.StringBuilder("BT /F1 12 Tf 50 750 Td 16 TL")
            For Each line As String In lines
                Dim s As String = line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
                text.Append(" (").Append(System.Text.RegularExpressions.Regex.Replace(s, "[^\x20-\xFF]", "?")).Append(") Tj T*")
            Next
            text.Append(" ET")
            Dim objs() As String = { _
                "<< /Type /Catalog /Pages 2 0 R >>", _
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>", _
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>", _
                "<< /Length " & text.Length & " >>" & vbLf & "stream" & vbLf & text.ToString() & vbLf & "endstream", _
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
            Dim pdf As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New System.Collections.Generic.List(Of Integer)
            For i As Integer = 0 To objs.Length - 1
                offsets.Add(pdf.Length)
                pdf.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref As Integer = pdf.Length
            pdf.Append("xref" & vbLf & "0 " & (objs.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Integer In offsets
                pdf.Append(o.ToString("0000000000")).Append(" 00000 n " & vbLf)
            Next
            pdf.Append("trailer" & vbLf & "<< /Size " & (objs.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            Return System.Text.Encoding.GetEncoding(28591).GetBytes(pdf.ToString())
        End Function

        ''' <summary>
        ''' Does nothing here, whereas Crystal Reports' Close releases the loaded report.
        ''' </summary>
        Public Sub Close()
        End Sub

        ''' <summary>
        ''' Empty too, unlike Crystal Reports, whose Dispose frees the report's resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Global.CrystalDecisions.Web

    ' Shows the report set as ReportSource: its name and its parameter values (those set on the
    ' report and those given in ParameterFieldInfo), kept in ViewState so a postback shows it again.
    Public Class CrystalReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Private mReportSource As Object
        Private mRefreshed As Boolean

        Public Sub New()
            MyBase.New(System.Web.UI.HtmlTextWriterTag.Div)
        End Sub

        Public Property ReportSource As Object
            Get
                Return mReportSource
            End Get
            Set(ByVal value As Object)
                mReportSource = value
                If value Is Nothing Then
                    ViewState.Remove("ReportLines")
                    ViewState.Remove("Page")
                End If
            End Set
        End Property

        Public Property ParameterFieldInfo As Global.CrystalDecisions.Shared.ParameterFields
        ''' <summary>
        ''' Both flags are kept but never read when rendering, whereas the Crystal Reports viewer
        ''' shows or hides its group tree and toolbar by them.
        ''' </summary>
        Public Property DisplayGroupTree As Boolean = True
        Public Property DisplayToolbar As Boolean = True

        Public Sub RefreshReport()
            Dim doc As Global.CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(mReportSource, Global.CrystalDecisions.CrystalReports.Engine.ReportDocument)
            If doc Is Nothing Then Exit Sub
            Dim lines As New System.Collections.Generic.List(Of String)(doc.Describe())
            If ParameterFieldInfo IsNot Nothing Then
                For Each f As Global.CrystalDecisions.Shared.ParameterField In ParameterFieldInfo
                    If Not doc.ParameterList().Contains(f.ParameterFieldName) Then lines.Add(f.ParameterFieldName & " = " & f.CurrentValues.ToString())
                Next
            End If
            ViewState("ReportLines") = String.Join(vbLf, lines.ToArray())
            mRefreshed = True
        End Sub

        Public Sub ShowNthPage(ByVal pageNumber As Integer)
            ' Only records the number for the "Page n" line, whereas the Crystal Reports viewer
            ' moves to that page of the rendered report.
            ViewState("Page") = pageNumber
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            ' A report source set without RefreshReport is shown all the same.
            If mReportSource IsNot Nothing AndAlso Not mRefreshed Then RefreshReport()
            MyBase.OnPreRender(e)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
            If ViewState("ReportLines") Is Nothing Then Exit Sub
            Dim lines() As String = CStr(ViewState("ReportLines")).Split(CChar(vbLf))
            writer.Write("<h3 class=""ReportName"">" & HttpUtility.HtmlEncode(lines(0)) & "</h3>")
            writer.Write("<table class=""ReportParameters"">")
            For i As Integer = 1 To lines.Length - 1
                Dim pair() As String = lines(i).Split(New String() {" = "}, 2, StringSplitOptions.None)
                writer.Write("<tr><td>" & HttpUtility.HtmlEncode(pair(0)) & "</td><td>" & HttpUtility.HtmlEncode(pair(pair.Length - 1)) & "</td></tr>")
            Next
            writer.Write("</table>")
            writer.Write("<p class=""ReportPage"">Page " & If(ViewState("Page"), 1) & "</p>")
        End Sub
    End Class

End Namespace
