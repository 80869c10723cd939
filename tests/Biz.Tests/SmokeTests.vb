Imports Xunit

Public Class SmokeTests
    <Fact> Public Sub LoginPageAnswers()
        Dim s As New WebSession()
        Dim html = s.GetPage("Login.aspx")
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        ' The login form must render an input named LoginID, whatever its other attributes or
        ' their order.
        Assert.Matches("<input\b[^>]*\bname=""LoginID""", html)
    End Sub
End Class
