''' <summary>
''' Handles the browser page: on load it applies any locale stored in the session, and each link
''' handler sends the user to another page with Response.Redirect. The two search handlers first set
''' a session flag to "True", then pick the search page by login type. The "Tracing" session value
''' controls how Page_Load and ChangePassword_Click handle errors.
''' </summary>
Public Class Browser
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Session("Tracing") = "False") Then
            ' The error trap is set only when Tracing is exactly "False"; any error then jumps to
            ' FoundError and the sub ends quietly.
            On Error GoTo FoundError
        End If
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped, so Session.LCID keeps its current value.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
FoundError:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Session("Tracing") = "True") Then
            ' With Tracing "True" an error jumps to the end label; otherwise Resume Next carries
            ' on past it.
            On Error GoTo FoundError
        Else
            On Error Resume Next
        End If
        Response.Redirect("ChangePassword.aspx")
FoundError:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Removing before adding leaves the flag as "True" whether or not it was already set.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        ' Both "Contact" and "LDAP-Contact" logins go to ContactSearch.aspx; every other login
        ' type goes to Search.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With no LastPage in the session the click does nothing.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("FrequentlyAsked.aspx")
    End Sub

    Private Sub ReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
