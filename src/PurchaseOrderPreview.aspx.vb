Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.SessionState
Imports CrystalDecisions.Web.CrystalReportSource
Imports CrystalDecisions.CrystalReports

''' <summary>
''' Shows the purchase order held in the session RecordLockPurchaseOrderID through
''' PurchaseOrder.rpt. It also shows counts of line items, attachments, associations and approvals,
''' and exports or prepares the report as a file.
''' </summary>
Public Class PurchaseOrderPreview
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Order matters here. Contacts are redirected first, then the culture is set, then the
    ''' timeout, pending-page and login-status checks run, and only then is the report bound. Each
    ''' Response.Redirect ends the request, so later steps never run for a redirected user.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet
        Dim tDBI As Table
        Dim lcNextPage As String
        Dim liNextPage As Integer
        Dim crTables As Tables
        Dim lcReportURL As String    'File Server URL where PurchaseOrders Reports reside

        Dim lcPhysicalFilePath As String
        Dim CrDiskFileDestinationOptions As DiskFileDestinationOptions
        Dim CrExportOptions As ExportOptions

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        'RS-361
        'If this is a contact, redirect
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        'If the user has specified a Language that is different from
        'the system default, then change the language to the one the
        'user wants.
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 leaves the session culture unchanged.
            If Session("LCID") <> 0 Then
                Session.LCID() = Session("LCID")
            End If
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' GoToPage is removed before the redirect so the target page does not bounce back here
        ' again.
        If IsNothing(Session("GoToPage")) = False Then
            Dim goToPage As String = Session("GoToPage")    'Check for what page to redirect to
            Session.Remove("GoToPage")
            Response.Redirect(goToPage)    'Redirect to page
        Else
            Session.Remove("GoToPage")
        End If

        ' LDAP-Agent sessions skip the status check. Any other session whose StillLoggedIn returns
        ' False, including False from a swallowed error, is sent to Login.aspx.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' LastPage is recorded only on the first GET that has a referrer, so postbacks don't
        ' replace it with this page's own URL.
        If Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")    'BUG 12025
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        'Mark the first time this page loads.  This will prevent the tables from updating with
        'every single post back.
        Session.Remove("InitialLoad")
        ' InitialLoad is reset to "False" on every load, postbacks included.
        Session.Add("InitialLoad", "False")

        'Check if there are unsaved details for this record.
        'If there are, the user will be redirected back to
        'the original page, such as the incident, to save the record.
        If IsNothing(Session("GoToPage")) = False Then
            Dim goToPage As String = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(goToPage)
        Else
            Session.Remove("GoToPage")
        End If

        Dim rpt As New ReportDocument
        Dim lDBI As New CrystalDecisions.Shared.ConnectionInfo
        Dim crTableLogOnInfos As New TableLogOnInfos
        Dim crTableLogoninfo As New TableLogOnInfo
        Dim paramRequestPurchaseOrderID As New ParameterField
        Dim paramRequestPurchaseOrderIDValue As New ParameterDiscreteValue
        Dim paramFields As New ParameterFields

        'Also used for CR 'pdf' export
        Dim crDiskFileDestinationOption As DiskFileDestinationOptions
        Dim crExportOption As ExportOptions
        Dim lcWriteFileName As String

        ' Adds a trailing backslash so the file name can be appended, for example \\srv\reports
        ' becomes \\srv\reports\.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            lcReportURL = Session("ReportsURL") & "\"
        Else
            lcReportURL = Session("ReportsURL")
        End If

        ' Falls back to the report kept under the application folder in a subfolder named by the
        ' session Version.
        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            lcReportURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            ' The message is emitted as client-side VBScript, so it only shows in browsers that
            ' run VBScript. Exit Sub leaves the viewer without a report source and skips the count
            ' buttons.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report File could not be located. Please check your Report Configuration, or contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        rpt.Load(lcReportURL & "PurchaseOrder.rpt")

        CrystalReportViewer1.Visible = True

        ' The same logon must be applied to every table in the report; a table left without it
        ' keeps the connection saved in the .rpt file.
        lDBI.Password = Session("ReportDBLoginIDPassword")
        lDBI.DatabaseName = Session("ReportDatabase")
        lDBI.ServerName = Session("ReportServerName")
        lDBI.UserID = Session("ReportDBLoginID")
        crTables = rpt.Database.Tables
        For Each crTable As Table In crTables
            crTableLogoninfo = crTable.LogOnInfo
            crTableLogoninfo.ConnectionInfo = lDBI
            crTable.ApplyLogOnInfo(crTableLogoninfo)
        Next

        CrystalReportViewer1.ReportSource = rpt
        '*******************************************************************

        '***************************************
        'PDF Code
        '***************************************
        'Get file name, this will be a temp file with no name to it
        lcWriteFileName = Environ("Temp") & "\CrystalReportTempFile.pdf"
        'Set Disk File options, this is what is done if there is a file already this will write in overwrite mode
        crDiskFileDestinationOption = New CrystalDecisions.Shared.DiskFileDestinationOptions
        crDiskFileDestinationOption.DiskFileName = lcWriteFileName
        'Get the export options of the report so we can write to disk
        crExportOption = rpt.ExportOptions
        With crExportOption
            'Set destination option
            .DestinationOptions = crDiskFileDestinationOption
            'Set export format .pdf
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With
        '*******************************************************************

        '****************************************************************
        'Set the paramter fields for the crystal report.
        '****************************************************************
        paramRequestPurchaseOrderID.ParameterFieldName = "ReportPurchaseOrderID"
        ' The parameter name must match the one defined in PurchaseOrder.rpt. The value comes from
        ' RecordLockPurchaseOrderID in the session.
        paramRequestPurchaseOrderIDValue.Value = Session("RecordLockPurchaseOrderID")
        paramRequestPurchaseOrderID.CurrentValues.Add(paramRequestPurchaseOrderIDValue)
        paramFields.Add(paramRequestPurchaseOrderID)

        ' Parameters must be on the viewer before RefreshReport so the report is run for this
        ' purchase order.
        CrystalReportViewer1.ParameterFieldInfo = paramFields

        '****************************************************************
        'Refresh the report.  This does the actual work.
        '****************************************************************
        CrystalReportViewer1.RefreshReport()

        '************************************
        ' Re-Paging
        '************************************

        'Make sure the report loads on page 1
        If Me.Page.IsPostBack = False Then
            ' The page counter resets to 1 only on first load; postbacks keep the page the user
            ' moved to.
            Session.Remove("ReportPage")
            Session.Add("ReportPage", 1)
        End If

        'If the user has moved past the first page, allow going back
        If Session("ReportPage") > 1 Then
            ShowPreviousPage.Enabled = True
        Else
            ShowPreviousPage.Enabled = False
        End If

        'If translations need to occur, do so.
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If

        'Check to see if this call has any line items
        ds = New DataSet
        ' Each count builds its filter by appending the purchase order ID unquoted, so the ID must
        ' be numeric for the query to be valid.
        Dim objBizBiz As Object = CreateObject("BizClass.NET")
        With objBizBiz
            ds = .EAGet("LineItem", _
                        "LineItemID", _
                        "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), _
                        999, _
                        "PurchaseOrderID Desc", _
                        Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' With no rows, the button keeps the text and style from the markup.
        If ds.Tables(0).Rows.Count > 0 Then
            Button1.ForeColor = Drawing.Color.DarkBlue
            Button1.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                ' The caption key is the language plus a singular or plural word. For example, 3
                ' rows in English give "3 " followed by the value of "English Line Items".
                Button1.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Item")
            Else
                Button1.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Items")
            End If
        End If

        'Check to see if this call has any Attachments
        objBizBiz = CreateObject("BizClass.NET")
        With objBizBiz
            ds = .EAGet("Attachments", _
                        "EAModuleID", _
                        "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), _
                        999, _
                        "EAModuleID Desc", _
                        Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If ds.Tables(0).Rows.Count > 0 Then
            ReportConfiguration.ForeColor = Drawing.Color.DarkBlue
            ReportConfiguration.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                ReportConfiguration.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                ReportConfiguration.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        objBizBiz = Nothing


        'Check to see if this call has any associations
        objBizBiz = CreateObject("BizClass.NET")
        With objBizBiz
            ds = .EAGet("Association", _
                        "AssociationID", _
                        "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), _
                        999, _
                        "AssociationID Desc", _
                        Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If ds.Tables(0).Rows.Count > 0 Then
            ReportAdministration.ForeColor = Drawing.Color.DarkBlue
            ReportAdministration.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                ReportAdministration.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
            Else
                ReportAdministration.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        objBizBiz = Nothing


        'Check to see if this call has any approvals
        objBizBiz = CreateObject("BizClass.NET")
        With objBizBiz
            ds = .EAGet("Approval", _
                        "ApprovalID", _
                        "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), _
                        999, _
                        "ApprovalID Desc", _
                        Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If ds.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Drawing.Color.DarkBlue
            Approvals.Font.Bold = True

            If ds.Tables(0).Rows.Count = 1 Then
                Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        objBizBiz = Nothing

' The normal path also falls through this label, so reaching it does not mean an error occurred.
HandleErr:


    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        CloseReportSource()
    End Sub

    Private Sub CloseReportSource()
        Dim lrpt As ReportDocument = TryCast(CrystalReportViewer1.ReportSource, ReportDocument)
        If lrpt IsNot Nothing Then
            lrpt.Close()
            lrpt.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Caption keys are "&lt;Language&gt; &lt;word&gt;" entries in Application state. A missing key
    ''' gives an empty caption.
    ''' </summary>
    Sub Translate()

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        Button3.Text = Application.Item(Session("Language") & " Search")
        ReportSelect.Text = Application.Item(Session("Language") & " PurchaseOrder")
        Button1.Text = Application.Item(Session("Language") & " Line Item")
HandleErr:
    End Sub

    ''' <summary>
    ''' Returns False when the permission call fails and the tracing handler catches the error.
    ''' </summary>
    Function IsAdmin() As Boolean

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************


        Dim lcLoginID As String = Session("LoginID")
        Dim objEasyAccess As Object = CreateObject("EasyAccess.biz")
        With objEasyAccess
            IsAdmin = .CheckAdminPermission(lcLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        objEasyAccess = Nothing
HandleErr:
        'Return value is implicit
    End Function

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Session.Abandon()
        Response.Redirect("Login.aspx")
HandleErr:
    End Sub

    ''' <summary>
    ''' Looks the login up in Agents first, then in LDAPLogin. It returns True only when a row is
    ''' found and its Status is not "Logged Out". If the tracing handler catches an error, the
    ''' result stays at the Boolean default of False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim ds As ADODB.Recordset

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Dim loginid As String = Replace(Session("LoginID"), "'", "''")

        Dim objEasyAccess As Object = CreateObject("EasyAccess.biz")
        With objEasyAccess
            ds = .EAGet("Agents", _
                        "Status", _
                        "AgentID ='" & loginid & "'", _
                        1, _
                        "AgentID Asc", _
                        Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        ' No Agents row means the login is checked against LDAPLogin instead.
        If ds.EOF Then
            StillLoggedIn = False    'No Agent - must be a Contact.
            ds.Close()
            objEasyAccess = Nothing
            objEasyAccess = CreateObject("EasyAccess.biz")
            With objEasyAccess
                ds = .EAGet("LDAPLogin", _
                            "Status", _
                            "LDAPLoginID ='" & loginid & "'", _
                            1, _
                            "LDAPLoginID Asc", _
                            Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            If ds.EOF = True Then
                StillLoggedIn = False    'No Agent - must be a Contact.
            Else
                If Not IsDBNull(ds.Fields("Status").Value) AndAlso ds.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False    'Logged off.
                Else
                    StillLoggedIn = True    'Still logged in!
                End If
            End If
        Else
            ' Only the first row's Status is read.
            ds.MoveFirst()
            ' A null Status on an Agents row counts as logged out. The LDAPLogin branch does
            ' not treat a null Status as logged out.
            If IsDBNull(ds.Fields("Status").Value) Then
                StillLoggedIn = False    'Logged off.
            ElseIf ds.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False    'Logged off.
            Else
                StillLoggedIn = True    'Still logged in!
            End If
        End If
        ds.Close()
        objEasyAccess = Nothing
HandleErr:
        'Return value is implicit
    End Function

    ''' <summary>
    ''' Both flags are written so a value left by the other link cannot carry over to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        Response.Redirect("Search.aspx")
HandleErr:
    End Sub

    ''' <summary>
    ''' Sets the opposite pair of flags to LinkButton2 before opening Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        Response.Redirect("Search.aspx")
HandleErr:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        ' Incident.aspx reads this flag to start a blank incident.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")
    End Sub


    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' This handler has no On Error handler, so export or file errors surface regardless of the
    ''' Tracing setting.
    ''' </summary>
    Private Sub PrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        Dim rpt As New ReportDocument
        Dim lDBI As New CrystalDecisions.Shared.ConnectionInfo
        Dim tDBI As Table
        Dim crTableLogoninfos As New TableLogOnInfos
        Dim crTableLogoninfo As New TableLogOnInfo
        Dim crTables As Tables
        Dim lcReportURL As String    'File Server URL where PO Reports reside
        Dim paramRequestPurchaseOrderID As New ParameterField
        Dim paramRequestPurchaseOrderIDValue As New ParameterDiscreteValue
        Dim paramFields As New ParameterFields

        Dim lcWriteFileName As String
        Dim crDiskFileDestinationOptions As DiskFileDestinationOptions
        Dim CrExportOptions As ExportOptions

        If Right(Session("ReportsURL"), 1) <> "\" Then
            lcReportURL = Session("ReportsURL") & "\"
        Else
            lcReportURL = Session("ReportsURL")
        End If

        'The Export to PDF function won't work if the report is pulled locally.
        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            lcReportURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report File could not be located. Please check your Report Configuration, or contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        rpt.Load(lcReportURL & "PurchaseOrder.rpt")

        CrystalReportViewer1.Visible = True

        lDBI.Password = Session("ReportDBLoginIDPassword")
        lDBI.DatabaseName = Session("ReportDatabase")
        lDBI.ServerName = Session("ReportServerName")
        lDBI.UserID = Session("ReportDBLoginID")
        crTables = rpt.Database.Tables
        For Each crTable As Table In crTables
            crTableLogoninfo = crTable.LogOnInfo
            crTableLogoninfo.ConnectionInfo = lDBI
            crTable.ApplyLogOnInfo(crTableLogoninfo)
        Next

        CloseReportSource()
        CrystalReportViewer1.ReportSource = rpt


        '***************************************
        'PDF Code
        '***************************************
        'Get file name, this will be a temp file with no name to it
        lcWriteFileName = Environ("Temp") & "\CrystalReportTempFile.pdf"
        'Set Disk File options, this is what is done if there is a file already this will write in overwrite mode
        crDiskFileDestinationOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions
        crDiskFileDestinationOptions.DiskFileName = lcWriteFileName
        'Get the export options of the report so we can write to disk
        crExportOptions = rpt.ExportOptions
        With crExportOptions
            'Set destination option
            .DestinationOptions = crDiskFileDestinationOptions
            'Set export format .pdf
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        'Choose which application to export to
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            'Get file name, this will be a temp file with no name to it
            lcWriteFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            lcWriteFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            lcWriteFileName = Environ("Temp") & "\CrystalReportExcelFile" & Guid.NewGuid().ToString("N") & ".xls"
        End If

        'Set Disk File options, this is what is done if there is a file already this will write in overwrite mode
        crDiskFileDestinationOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions
        crDiskFileDestinationOptions.DiskFileName = lcWriteFileName

        'Get the export options of the report so we can write to disk
        crExportOptions = rpt.ExportOptions
        With crExportOptions
            'Set destination option
            .DestinationOptions = crDiskFileDestinationOptions
            'Set export format
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile

            If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel
            End If
        End With

        '****************************************************************
        'Set the paramter fields for the crystal report.
        '****************************************************************
        rpt.SetParameterValue("ReportPurchaseOrderID", Session("RecordLockPurchaseOrderID"))
        rpt.Export()

        ' Clearing removes the page markup already buffered, so only the exported file is sent.
        Response.Clear()
        Response.Buffer = True

        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            Response.ContentType = "application/pdf"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            Response.ContentType = "application/msword" 'MIME type word (.doc)
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            Response.ContentType = "application/vnd.ms-xls" 'MIME type for excel (.xls)
        End If

        Dim FileName As String    'name of the file (just the file name)
        Dim FilePath As String    'path to the file (to send to client)
        Dim mime As String    'content type

        'download xls(Excel) and xls from asp.Net
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            FilePath = lcWriteFileName
            FileName = lcWriteFileName

            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")

            'Extract the file name
            FileName = System.IO.Path.GetFileName(FileName)

            Response.Clear()

            'Tell the client how to save the file if user clicks the Save 
            'button of the File Download dialog
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            'Write to client - this gets the user to open the download file dialog box
            Response.Flush()
            Response.WriteFile(FilePath)
        Else
            'Write to client- Doesn't show download window.  
            Response.WriteFile(lcWriteFileName)
        End If

        Response.Flush() : Response.SuppressContent = True
        'Calling Response.End here causes an error: Thread was being aborted.
        System.IO.File.Delete(lcWriteFileName)
        Response.End()

    End Sub

    Private Sub ReportAdministration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub

    Private Sub ReportConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportConfiguration.Click
        Response.Redirect("PurchaseOrderAttachments.aspx")
    End Sub

    Private Sub ReportSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportSelect.Click
        Response.Redirect("PurchaseOrder.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' There is no upper bound; the count grows with each click. A missing counter restarts at page
    ''' 1.
    ''' </summary>
    Private Sub ShowNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowNextPage.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Dim liNextPage As Integer
        If Not IsNothing(Session("ReportPage")) Then
            liNextPage = Session("ReportPage")
            liNextPage += 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", liNextPage)
        Else
            liNextPage = 1
            Session.Add("ReportPage", liNextPage)
        End If

        'Set the report to display the next page
        CrystalReportViewer1.ShowNthPage(liNextPage)

        'Set the label to show the current page the user is on
        PageLabel.Text = "Page " & liNextPage

        If liNextPage > 1 Then
            ShowPreviousPage.Enabled = True
        End If
HandleErr:
    End Sub

    ''' <summary>
    ''' At or below page 1, the label shows Page 1 and the button is disabled, but the decremented
    ''' value is still stored in the session.
    ''' </summary>
    Private Sub ShowPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPreviousPage.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Dim liNextPage As Integer
        If Not IsNothing(Session("ReportPage")) Then
            liNextPage = Session("ReportPage")
            liNextPage -= 1
            Session.Remove("ReportPage")
            Session.Add("ReportPage", liNextPage)
        Else
            liNextPage = 1
            Session.Add("ReportPage", liNextPage)
        End If

        'set the report to display the next page
        CrystalReportViewer1.ShowNthPage(liNextPage)

        If liNextPage > 1 Then
            'set the label to show the current page the user is on
            PageLabel.Text = "Page " & liNextPage
        Else
            PageLabel.Text = "Page 1"
            ShowPreviousPage.Enabled = False
        End If

HandleErr:

    End Sub


    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub

    Protected Sub EMailSupplierButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EMailSupplierButton.Click

        '************************************
        ' Tracing
        '************************************
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        '************************************

        Dim rpt As New ReportDocument
        Dim lDBI As New CrystalDecisions.Shared.ConnectionInfo
        Dim tDBI As Table
        Dim crTableLogoninfos As New TableLogOnInfos
        Dim crTableLogoninfo As New TableLogOnInfo
        Dim crTables As Tables
        Dim lcReportURL As String    'File Server URL where PO Reports reside
        Dim paramRequestPurchaseOrderID As New ParameterField
        Dim paramRequestPurchaseOrderIDValue As New ParameterDiscreteValue
        Dim paramFields As New ParameterFields

        Dim lcWriteFileName As String
        Dim crDiskFileDestinationOptions As DiskFileDestinationOptions
        Dim CrExportOptions As ExportOptions

        If Right(Session("ReportsURL"), 1) <> "\" Then
            lcReportURL = Session("ReportsURL") & "\"
        Else
            lcReportURL = Session("ReportsURL")
        End If

        'The Export to PDF function won't work if the report is pulled locally.
        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            lcReportURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If System.IO.File.Exists(lcReportURL & "PurchaseOrder.rpt") = False Then
            ' This message is looked up by language key, unlike the untranslated text used in
            ' Page_Load and PrintReport_Click.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        rpt.Load(lcReportURL & "PurchaseOrder.rpt")

        lDBI.Password = Session("ReportDBLoginIDPassword")
        lDBI.DatabaseName = Session("ReportDatabase")
        lDBI.ServerName = Session("ReportServerName")
        lDBI.UserID = Session("ReportDBLoginID")
        crTables = rpt.Database.Tables
        For Each crTable As Table In crTables
            crTableLogoninfo = crTable.LogOnInfo
            crTableLogoninfo.ConnectionInfo = lDBI
            crTable.ApplyLogOnInfo(crTableLogoninfo)
        Next

        ' The group tree and toolbar are turned off on the viewer before the redirect.
        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False


        '***************************************
        'PDF Code
        '***************************************
        'Get file name, this will be a temp file with no name to it
        lcWriteFileName = Environ("Temp") & "\" & "PurchaseOrder" & Session("RecordLockPurchaseOrderID") & ".pdf"
        'Delete the previous report if it exists.
        On Error Resume Next
        System.IO.File.Delete(lcWriteFileName)
        ' This restores the error handling chosen by the Tracing setting.
        If Session("Tracing") = "False" Then
            On Error GoTo HandleErr
        Else
            On Error GoTo 0
        End If

        'Set Disk File options, this is what is done if there is a file already this will write in overwrite mode
        crDiskFileDestinationOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions
        crDiskFileDestinationOptions.DiskFileName = lcWriteFileName
        'Get the export options of the report so we can write to disk
        crExportOptions = rpt.ExportOptions
        With crExportOptions
            'Set destination option
            .DestinationOptions = crDiskFileDestinationOptions
            'Set export format .pdf
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With
        '*******************************************************************

        '****************************************************************
        'Set the paramter fields for the crystal report.
        '****************************************************************
        paramRequestPurchaseOrderID.ParameterFieldName = "ReportPurchaseOrderID"
        paramRequestPurchaseOrderIDValue.Value = Session("RecordLockPurchaseOrderID")
        paramRequestPurchaseOrderID.CurrentValues.Add(paramRequestPurchaseOrderIDValue)
        paramFields.Add(paramRequestPurchaseOrderID)


        ' This passes the ParameterDiscreteValue object itself, not the session value, as the
        ' parameter value.
        rpt.SetParameterValue("ReportPurchaseOrderID", paramRequestPurchaseOrderIDValue)

        rpt.Export()
        rpt.Close()
        rpt.Dispose()

        Response.Clear()
        Response.Buffer = True
        ' Response.Redirect ends this request. The exported PDF is left in the temp folder.
        Response.Redirect("EMailSupplier.aspx")

HandleErr:


    End Sub

    Protected Sub RequisitionConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequisitionConsole.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    Protected Sub Approvals_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("PurchaseOrderApprovals.aspx")
    End Sub

End Class
