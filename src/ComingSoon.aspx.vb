' Serves a logged-in page that first follows any pending GoToPage redirect. It then loads
' broadcast messages through a late-bound business object and joins them into one HTML-encoded
' scrolling banner, written straight into the response. It also records the referring page and
' resets some session flags. The buttons redirect to other pages or end the session. Error
' trapping is on only when Session "Tracing" equals "False".
Option Strict Off
Option Explicit On


Partial Class ComingSoon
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
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' If Tracing holds anything else, or nothing, no handler is set and errors surface
            ' normally. With the handler set, any error jumps to the end of the method and
            ' silently skips every remaining step.
            On Error GoTo Err_Handler
        End If
        Dim UserObject As Object
        Dim GridSource, ViewString, Link, LastPage As String
        Dim UserDS As ADODB.Recordset
        Dim BannerString As String

        If Session("LoggedIn") Is Nothing Then
            ' The one-argument Redirect ends the current response, so nothing below runs for a
            ' session without a login.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' ====================== CHECK GOTOPAGE
        If Not IsNothing(Session("GoToPage")) Then
            ' A stored GoToPage target is used once: it is removed before redirecting so the next
            ' load does not loop back to it.
            LastPage = CType(Session("GoToPage"), String)
            Session.Remove("GoToPage")
            Response.Redirect(LastPage)
        Else
            Session.Remove("GoToPage")
        End If
        ' ====================== END OF CHECK GOTOPAGE


        UserObject = CreateObject("EasyAccess.biz")
        ' Asks for rows whose Status is 'Broadcast Message', newest PostingDate first, passing the
        ' session's login type, login ID and session ID.
        UserDS = UserObject.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message'", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If UserDS.EOF = False Then
            UserDS.MoveFirst()
        Else
            ' With no rows the banner gets a fixed notice and the loop below does not run.
            BannerString = "No current Broadcast Messages.............."
        End If

        While Not UserDS.EOF
            ' The first message starts the banner and later ones are joined with a run of dots, so
            ' messages "A" and "B" give "A" & "..............." & "B".
            If Len(BannerString) < 1 Then
                BannerString = "" & UserDS.Fields("Message").Value
            Else
                BannerString = BannerString & "..............." & UserDS.Fields("Message").Value
            End If
            UserDS.MoveNext()
        End While

        UserDS.Close()
        UserObject = Nothing

        ' The banner text is HTML-encoded before it goes into the marquee. Hovering sets
        ' scrollAmount to 0 to stop scrolling, and leaving sets it to 4.
        Link = "<html>" &
             "<MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 374px;  LEFT: 40px; WIDTH: 743px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Server.HtmlEncode(BannerString) & "</b></MARQUEE>" & "</html>"
        Response.Write(Link)

        ' Only a first load that arrived with a referrer overwrites LastPage, so postbacks keep
        ' the earlier value.
        If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        Label1.Text = "Sneak Preview.... New Features Coming Soon To .Biz..."

        ' ConsoleSearchCriteria is reset to Incidents only on the first load, so a value set
        ' before a postback is kept.
        If Not Page.IsPostBack Then
            ' initialze console search citeria being saved in Session. Defaulted to Incidents
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        ' ====================== CHECK GOTOPAGE
        If Not IsNothing(Session("GoToPage")) Then
            ' The same one-shot GoToPage check runs again after the session updates above.
            LastPage = CType(Session("GoToPage"), String)
            Session.Remove("GoToPage")
            Response.Redirect(LastPage)
        Else
            Session.Remove("GoToPage")
        End If
        ' ====================== END OF CHECK GOTOPAGE
Err_Handler:
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' Abandon discards all session values, so the login page starts a fresh session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Handler:
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click

        Response.Redirect("RequisitionConsole.aspx")

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click


        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

End Class
