' Business layer, part: incidents (issue 6). The methods only the incident pages call.
Imports System.Runtime.InteropServices

''' <summary>
''' Mono's HttpServerUtility.CreateObject throws "COM is not supported", so a page that calls
''' Server.CreateObject("EasyAccess.biz") shadows its Server property with this wrapper, whose
''' CreateObject finds the business-layer class by ProgId as Interaction.CreateObject does; the
''' other members pass through. (Shared by every page that needs it; the lead may move it.)
''' </summary>
Public Class PageServer
    Private ReadOnly Inner As HttpServerUtility

    Public Sub New(ByVal Inner As HttpServerUtility)
        Me.Inner = Inner
    End Sub

    Public Function CreateObject(ByVal ProgID As String, Optional ByVal ServerName As String = "") As Object
        Return Interaction.CreateObject(ProgID)
    End Function

    Public Function MapPath(ByVal Path As String) As String
        Return Inner.MapPath(Path)
    End Function

    Public Function HtmlEncode(ByVal Text As String) As String
        Return Inner.HtmlEncode(Text)
    End Function

    Public Function HtmlDecode(ByVal Text As String) As String
        Return Inner.HtmlDecode(Text)
    End Function

    Public Function UrlEncode(ByVal Text As String) As String
        Return Inner.UrlEncode(Text)
    End Function

    Public Function UrlDecode(ByVal Text As String) As String
        Return Inner.UrlDecode(Text)
    End Function

    Public Sub Transfer(ByVal Path As String)
        Inner.Transfer(Path)
    End Sub

    Public Property ScriptTimeout() As Integer
        Get
            Return Inner.ScriptTimeout
        End Get
        Set(ByVal Value As Integer)
            Inner.ScriptTimeout = Value
        End Set
    End Property
End Class

Partial Public Class EasyAccessBiz

End Class
