Imports System
Imports System.Web.Mail
Imports ADODB

''' <summary>
''' Page for e-mailing a supplier a purchase order with the order's PDF attached, then filing a copy
''' of that PDF as an attachment record. The other handlers only navigate.
''' </summary>
Public Class EMailSupplier
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Comments As System.Web.UI.WebControls.TextBox
    Protected WithEvents SendFeedback As System.Web.UI.WebControls.Button
    Protected WithEvents YourNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EMailAddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents YourPhoneNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents FeedbackTextLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents Subject As System.Web.UI.WebControls.TextBox
    Protected WithEvents BCC As System.Web.UI.WebControls.TextBox
    Protected WithEvents CC As System.Web.UI.WebControls.TextBox
    Protected WithEvents EMailAddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents EMailContactLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Attachment As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It sends contacts away and applies the session LCID. On first load it
    ''' fills From with the agent's address. It fills To, Subject, Body and Attachment from session
    ''' values only when the referrer is the purchase order page or its preview.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim UserName As String
        Dim rst As Recordset = New Recordset
        Dim oBiz As Object
        Dim strSQL As String

        ' When Tracing is "False", any runtime error jumps to the empty ErrorHandler label. The
        ' rest of the load is then skipped without a message; with any other Tracing value, errors
        ' surface normally.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Response.Redirect ends the request by default, so none of the code below runs for
        ' contact logins.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            'This is being done for security reasons. If Contacts were allowed to access the EAAgent folder then
            'they would have access to the admin pages.
            Response.Redirect(Session.Item("ConsolePage"))
        End If

        ' An LCID of 0 is ignored, so the session keeps its current culture.
        If IsNothing(Session.Item("LCID")) = False Then
            If Session.Item("LCID") <> 0 Then Session.LCID = Session.Item("LCID")
        End If

        ErrorMessage.Text = ""
        UserName = Session.Item("LoginID")
        ' Only on the first GET; on postbacks the From box keeps whatever the user typed.
        ' Apostrophes are doubled for the filter, so a login of O'Neil becomes AgentID =
        ' 'O''Neil'.
        If Not UserName Is Nothing And Page.IsPostBack = False Then
            strSQL = "AgentID = '" & Replace(UserName, "'", "''") & "'"
            oBiz = CreateObject("EasyAccess.biz")
            rst = oBiz.EAGet("Agents", "*", strSQL, 200, "AgentID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' With no matching agent row the load ends here. That skips the referrer prefill, the
            ' GoBack text and the translation for this request.
            If rst.EOF Then
                rst.Close()
                oBiz = Nothing
                Exit Sub
            End If
            ' The agent's EmailAddress column goes into the Name box, which SendFeedback_Click
            ' uses as the From address.
            If Not IsDBNull(rst.Fields("EmailAddress").Value) Then Name.Text = rst.Fields("EmailAddress").Value
            rst.Close()
            oBiz = Nothing
        End If

        ' Right() needs the referrer to end exactly in the page name: 18 characters for
        ' PurchaseOrder.aspx and 25 for PurchaseOrderPreview.aspx. A referrer with a query string
        ' matches neither, so the fields stay empty. On a postback the referrer is this page, so
        ' user edits are not overwritten.
        If IsNothing(Request.UrlReferrer) = False Then
            If Right(Request.UrlReferrer.ToString, 18) = "PurchaseOrder.aspx" Then
                EMailAddress.Text = Session("PurchaseOrderSupplierEMail")
                Subject.Text = "Purchase Order #" & Session("PurchaseOrderNumber")
                Comments.Text = Session("PurchaseOrderSummary")
                EMailContactLabel.Text = "E-Mail Supplier " & Session.Item("PurchaseOrderSupplier")
                ' GoBack_Click reads this module value. "PurchaseOrder" is neither Incident nor
                ' Problem, so going back falls through to LastPage.
                Session.Remove("EMailContactEAModule")
                Session.Add("EMailContactEAModule", "PurchaseOrder")
                ' Shows the same path that SendFeedback_Click rebuilds from session rather than
                ' reading this box. For example, Temp of C:\Temp and ID 42 give
                ' C:\Temp\PurchaseOrder42.pdf.
                Attachment.Text = Environ("Temp") & "\PurchaseOrder" & Session.Item("RecordLockPurchaseOrderID") & ".pdf"
            End If
            If Not Request.UrlReferrer Is Nothing AndAlso Right(Request.UrlReferrer.ToString, 25) = "PurchaseOrderPreview.aspx" Then
                EMailAddress.Text = Session("PurchaseOrderSupplierEMail")
                Subject.Text = "Purchase Order #" & Session("PurchaseOrderNumber")
                Comments.Text = Session("PurchaseOrderSummary")
                EMailContactLabel.Text = "E-Mail Supplier " & Session.Item("PurchaseOrderSupplier")
                Session.Remove("EMailContactEAModule")
                Session.Add("EMailContactEAModule", "PurchaseOrder")
                Attachment.Text = Environ("Temp") & "\PurchaseOrder" & Session.Item("RecordLockPurchaseOrderID") & ".pdf"
            End If
        End If

        ' Set on every request. On a non-English first load, Translate then replaces it with the
        ' translated "Go Back".
        GoBack.Text = "Back to P.0. " & Session.Item("PurchaseOrderNumber")

        'Change terminology if necessary
        If Session.Item("Language") <> "English" And Page.IsPostBack = False Then Translate()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each caption is read from Application state under the key "&lt;Language&gt; &lt;English
    ''' caption&gt;", for example "French To". A missing key gives Nothing, which leaves that
    ''' control with empty text.
    ''' </summary>
    Private Sub Translate()
        EMailContactLabel.Text = Application.Item(Session.Item("Language") & " E-Mail Contact")
        YourNameLabel.Text = Application.Item(Session.Item("Language") & " From")
        EMailAddressLabel.Text = Application.Item(Session.Item("Language") & " To")
        Label1.Text = Application.Item(Session.Item("Language") & " CC")
        Label2.Text = Application.Item(Session.Item("Language") & " BCC")
        YourPhoneNumberLabel.Text = Application.Item(Session.Item("Language") & " Subject")
        FeedbackTextLabel.Text = Application.Item(Session.Item("Language") & " Body")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        GoBack.Text = Application.Item(Session.Item("Language") & " Go Back")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        SendFeedback.Text = Application.Item(Session.Item("Language") & " Send E-mail")
    End Sub

    ''' <summary>
    ''' The ErrorHandler label is also reached by normal fall-through, and it only exits.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the open-incident flag on and the priority-1 flag off before going to Search.aspx.
    ''' Removing SearchDatagridPage discards any stored grid page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Only the priority-1 flag is changed; OpenIncidentRedirect keeps whatever value it already
    ''' had.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' A contact gets a client-side VBScript message box written into the response instead of a
    ''' redirect.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session.Item("LoginType") = "Contact" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Only Agents can change their profile."")</script>")
            Exit Sub
        End If

        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Checks run in order: Incident, then Problem, then LastPage. If none applies, the postback
    ''' simply redisplays this page.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session.Item("EMailContactEAModule") = "Incident" Then Response.Redirect("Incident.aspx")
        If Session.Item("EMailContactEAModule") = "Problem" Then Response.Redirect("Problem.aspx")
        If IsNothing(Session.Item("LastPage")) = False Then Response.Redirect(Session.Item("LastPage"))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub

    ''' <summary>
    ''' Steps in order: validate addresses, build the message, attach the temp PDF, take the SMTP
    ''' server from settings row 1, and send. Then, if auditing is enabled, write an audit row.
    ''' Finally copy the PDF under a free name into the attachment store, record it, delete the temp
    ''' file and return to PurchaseOrder.aspx.
    ''' </summary>
    Private Sub SendFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendFeedback.Click
        Dim objMsg As System.Web.Mail.MailMessage
        Dim objAttach As MailAttachment
        Dim strFileName As String
        Dim aryFields(255) As Object
        Dim ref As Object
        Dim oBiz, objResult As Object
        Dim RS As Recordset
        Dim strPath As String
        Dim strFile As String
        Dim intCount As Integer
        Dim blnDone As Boolean

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        objMsg = New System.Web.Mail.MailMessage

        ' Each validation failure writes a VBScript alert and returns before anything is sent.
        If Trim(Name.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the from E-Mail Address."")</script>")
            Exit Sub
        End If
        If Trim(EMailAddress.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the To E-Mail Address."")</script>")
            Exit Sub
        End If
        objMsg.To = EMailAddress.Text
        objMsg.From = Name.Text
        objMsg.Subject = Subject.Text
        objMsg.Body = Comments.Text
        objMsg.Cc = CC.Text
        objMsg.Bcc = BCC.Text

        ' Rebuilt from session, not from the Attachment box. MailAttachment raises an error if the
        ' file is missing; with Tracing "False" that ends the handler silently.
        strFileName = Environ("Temp") & "\PurchaseOrder" & Session.Item("RecordLockPurchaseOrderID") & ".pdf"
        objAttach = New MailAttachment(strFileName)
        objMsg.Attachments.Add(objAttach)

        oBiz = CreateObject("EasyAccess.biz")
        RS = oBiz.EAGet("EMailSettings", "*", "EMailSettingsID = 1", 1, "EMailSettingsID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        ' With no settings row nothing is sent, and the temp PDF stays in place.
        If RS.EOF Then
            RS.Close()
            Exit Sub
        Else
            RS.MoveFirst()
            ' A null SMTPServer leaves SmtpMail.SmtpServer at its previous value. That property is
            ' shared by the whole application.
            If IsDBNull(RS.Fields("SMTPServer").Value) = False Then
                SmtpMail.SmtpServer = RS.Fields("SMTPServer").Value
            End If
            RS.Close()
            oBiz = Nothing
        End If

        SmtpMail.Send(objMsg)

        ' Each audit column is passed as a "Column = value" string for EASave. AuditDate parts are
        ' not zero-padded, so 9:05:07 is written as 9:5:7.
        If Session.Item("Auditing") = "Enabled" Then
            Dim SQL(255)

            SQL(0) = "ID = " & Session.Item("RecordLockPurchaseOrderID")
            SQL(1) = "AuditField = 'E-Mailed Supplier PurchaseOrder" & Session.Item("RecordLockPurchaseOrderID") & ".pdf'"
            SQL(2) = "AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            SQL(3) = "Action = 'E-Mail Supplier'"
            SQL(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now()
            SQL(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            oBiz = CreateObject("BizClass.NET")
            objResult = oBiz.EASave("Audit", "AuditID", SQL, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            oBiz = Nothing
        End If


        ref = Session.Item("RecordLockPurchaseOrderID")
        blnDone = False
        intCount = 1
        strFile = strFileName

        ' Keeps cutting at the first backslash until none is left. C:\Temp\PurchaseOrder42.pdf
        ' becomes Temp\PurchaseOrder42.pdf, then PurchaseOrder42.pdf. At that point InStr returns
        ' 0, Mid(s, 1) leaves the name unchanged, and the loop stops.
        Dim intIndex As Integer = 1
        While intIndex <> 0
            intIndex = InStr(strFile, "\")
            strFile = Mid(strFile, intIndex + 1)
        End While

        strPath = Server.MapPath(".")
        ' The target becomes <AttachmentUNC>\PurchaseOrder42\PurchaseOrder42.pdf, with one folder
        ' per purchase order ID.
        strFile = Session.Item("AttachmentUNC") & "\PurchaseOrder" & ref & "\" & strFile
        ' Tries at most 255 names. The first collision replaces ".pdf" with "-1.pdf". Later
        ' collisions cut the last five characters, the digit plus ".pdf", and append the count. So
        ' PurchaseOrder42.pdf becomes PurchaseOrder42-1.pdf, then PurchaseOrder42-2.pdf.
        While Not (blnDone Or intCount > 255)
            If System.IO.File.Exists(strFile) Then
                If InStr(strFile, "-") < 1 Then
                    strFile = Left(strFile, Len(strFile) - 4) & "-" & intCount & ".pdf"
                Else
                    strFile = Left(strFile, Len(strFile) - 5) & intCount & ".pdf"
                End If
            Else
                blnDone = True
            End If
            intCount += 1
        End While

        ' The folder is created only when missing. File.Copy without overwrite raises an error if
        ' strFile still exists after the search.
        If Not System.IO.Directory.Exists(Session.Item("AttachmentUNC") & "\PurchaseOrder" & ref) Then
            strPath = Session.Item("AttachmentUNC") & "\PurchaseOrder" & ref
            System.IO.Directory.CreateDirectory(strPath)
        End If
        System.IO.File.Copy(strFileName, strFile)

        ' ReDim replaces the 256-slot array with six slots; slot 5 is left unset. The values are
        ' module name, record ID, stored path, timestamp and 0.
        ReDim aryFields(5)
        aryFields(0) = "PurchaseOrder"
        aryFields(1) = Session("RecordLockPurchaseOrderID")
        ' A path such as \\srv\O'Neil\... is stored as \\srv\O''Neil\...
        aryFields(2) = Replace(strFile, "'", "''")          'Change any apostrophe's so the SQL statement does not fail
        aryFields(3) = Now
        aryFields(4) = 0
        oBiz = CreateObject("EasyAccess.biz")
        objResult = oBiz.saveAttachment(aryFields, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        oBiz = Nothing

        ' The temp file is removed only after the copy and the record succeed. Any earlier error
        ' leaves it in Temp for the next send.
        System.IO.File.Delete(strFileName)
        Response.Redirect("PurchaseOrder.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Redirects to the console page stored in session, the same target used for contacts in
    ''' Page_Load.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
