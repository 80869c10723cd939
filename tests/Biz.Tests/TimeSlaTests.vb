Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Time and SLAs (issue 15): one test a job of the issue, then the rules they rest on.</summary>
Public Class TimeSlaTests

    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    Private Shared Function Message(html As String) As String
        Return Regex.Match(html, "MsgBox\s*""\s*([^""]*)").Groups(1).Value.Trim()
    End Function

    Private Shared Function Login() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    Private Shared Function InputValue(html As String, id As String) As String
        Dim tag = Regex.Match(html, "<input[^>]*id=""" & id & """[^>]*>").Value
        Return Net.WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    <Fact> Public Sub Job01_TimeCodeIsSavedAndDeleted()
        Dim s = Login()
        Dim code = "TC" & Stamp()
        s.GetPage("PreDefinedTimeCodes.aspx")
        ' The mistake: a time code without its first tier.
        Dim html = s.PostBack("PreDefinedTimeCodes.aspx", F("Product", ""), "SaveCategorization")
        Assert.Contains("Please enter the Tier1", Message(html))
        html = s.PostBack("PreDefinedTimeCodes.aspx", F("Product", code, "Version", "Support", "Description", "Phone support"), "SaveCategorization")
        Dim id = Db("SELECT max(TimeCodeID) FROM TimeCode WHERE Tier1 = @p0", code)
        Assert.NotEqual("", id)
        Assert.Contains(code, html)
        ' Pick it in the grid, then Delete and Yes.
        html = s.PostBack("PreDefinedTimeCodes.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id))
        Assert.Equal(code, InputValue(html, "Product"))
        s.PostBack("PreDefinedTimeCodes.aspx", Nothing, "DeleteCategorization")
        html = s.PostBack("PreDefinedTimeCodes.aspx", Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM TimeCode WHERE Tier1 = @p0", code))
        Assert.DoesNotContain(code, html)
    End Sub

End Class
