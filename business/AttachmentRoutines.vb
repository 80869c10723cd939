' The attachment-name check the upload pages call by name before they save a file into the
' attachment folder, which the web server also serves (AttachmentURL).
Public Module AttachmentRoutines

    ' True for a file the web server would run rather than send: ASP/ASP.NET handlers and CGI scripts.
    Public Function IsBlockedAttachment(ByVal Name As String) As Boolean
        Dim Blocked() As String = {".asp", ".aspx", ".asa", ".asax", ".ascx", ".ashx", ".asmx", ".axd", ".cer", ".cdx", ".config", ".cshtml", ".vbhtml", ".shtml", ".shtm", ".stm", ".svc", ".rem", ".soap", ".idc", ".htr", ".php", ".pl", ".cgi"}
        Dim Ext As String = System.IO.Path.GetExtension(Name.TrimEnd("."c, " "c)).ToLowerInvariant()
        Return Array.IndexOf(Blocked, Ext) >= 0
    End Function

End Module
