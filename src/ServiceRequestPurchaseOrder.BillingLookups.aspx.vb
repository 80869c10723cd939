Imports ADODB
Imports System.Data
Imports System.Data.SqlClient

Partial Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Opens Company.aspx for the chosen supplier. The user needs Read permission on Contact. A
    ''' name search goes into the session and, when a company's name matches exactly, its CompanyID
    ''' is stored as the record to lock and CompanyRedirect is set.
    ''' </summary>
    Protected Sub SupplierLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplierLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim CompanyID As Long
        Dim CompanyName As String

        Dim bizObject As Object
        Dim objRS As ADODB.Recordset

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ' The refusal is written into ErrorMessage as a VBScript MsgBox, so it pops up in the
            ' browser when the page renders, using the translated text and the session's box
            ' title.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' A supplier named X'Y gives "CompanyName Like '%X''Y%'"; a blank supplier gives "1=1",
        ' which matches every company.
        If Trim(Supplier.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Supplier.SelectedItem.Text, "'", "''") & "%'")

            objRS = New ADODB.Recordset
            CompanyName = Supplier.SelectedItem.Text

            bizObject = CreateObject("EasyAccess.biz")

            objRS = bizObject.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            ' Only the first exact match is used; when there is none, CompanyID and
            ' CompanyRedirect keys from an earlier lookup stay in the session.
            If objRS.EOF = False Then

                objRS.MoveFirst()
                CompanyID = objRS.Fields("CompanyID").Value

                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)

                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If

            objRS.Close()
            bizObject = Nothing

        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If

        ' The company page's grid type, highlighted row and page index are reset so it opens fresh
        ' on the new criteria.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")

        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        ' SaveDirtyData is called before the redirect, since nothing after Response.Redirect runs.
        SaveDirtyData()

        Response.Redirect("Company.aspx")
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Rebuilds BillingAttentionTo for the chosen billing company: the previously selected contact
    ''' first, then a blank entry, then the company's contacts in ContactID order.
    ''' </summary>
    Protected Sub BillingCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingCompany.SelectedIndexChanged
        Dim strSelected As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' An expired session is abandoned before the redirect, so the login page starts a new one.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim objXMLDoc As DataSet
        Dim intTotalRecords As Object = 0
        Dim bizObject As Object
        Dim objRow As DataRow
        Dim strLastContactID As String = ""

        If Not IsNothing(BillingCompany.SelectedItem) Then
            If Not IsNothing(BillingAttentionTo.SelectedItem) Then
                If Trim(BillingAttentionTo.SelectedItem.Text) <> "" Then
                    strSelected = BillingAttentionTo.SelectedItem.Text
                End If
            End If
            BillingAttentionTo.Items.Clear()
            ' strSelected is still Nothing when no non-blank contact was selected.
            BillingAttentionTo.Items.Add(strSelected)
            BillingAttentionTo.Items.Add("")

            ' BizClass.NET returns a DataSet here, where EasyAccess.biz returns an ADODB
            ' Recordset.
            bizObject = CreateObject("BizClass.NET")

            objXMLDoc = bizObject.EAGet("Contact", "ContactID",
                                     "CompanyName = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc",
                                     Session("LoginType"), Session("LoginID"), Session.SessionID)


            ' Rows arrive sorted by ContactID, so repeats are adjacent and comparing with the
            ' previous ID skips them: A, A, B adds A and B; the kept contact at the top can still
            ' appear again.
            For Each objRow In objXMLDoc.Tables(0).Rows
                If Not IsDBNull(objRow("ContactID")) Then
                    If strLastContactID <> objRow("ContactID").ToString Then
                        BillingAttentionTo.Items.Add(objRow("ContactID").ToString)
                    End If
                    strLastContactID = objRow("ContactID").ToString
                End If
            Next

            objXMLDoc.Dispose()
            bizObject = Nothing
        End If
        Exit Sub

ErrorHandler:

    End Sub

    ' The events below had no handler; each does what the page's own twins do (AttentionTo_SelectedIndexChanged,
    ' BillingCompany_SelectedIndexChanged, PurchaseOrderPreview.EMailSupplierButton_Click,
    ' ServiceRequestPurchaseOrderLineItems.PrintPurchaseOrder_Click). The preview page this page names
    ' (ServiceRequestPurchaseOrderPreview.aspx) does not exist: PurchaseOrderPreview.aspx does that work.
    Protected Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        ' Does for the shipping AttentionTo list what the billing handler does; the kept text is
        ' trimmed, and a blank one is still added as the first entry.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim strLastContactID As String = ""
        Dim strRestoreAttentionTo As String = ""
        If IsNothing(Company.SelectedItem) = False Then
            If Not IsNothing(AttentionTo.SelectedItem) Then strRestoreAttentionTo = Trim(AttentionTo.SelectedItem.Text)
            AttentionTo.Items.Clear()
            AttentionTo.Items.Add(strRestoreAttentionTo)
            AttentionTo.Items.Add("")
            Dim bizObject As DataSet = CreateObject("BizClass.NET").EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' No null check here: a null ContactID becomes an empty string through ToString and
            ' goes through the same repeat check.
            For Each drwContact As DataRow In bizObject.Tables(0).Rows
                If strLastContactID <> drwContact("ContactID").ToString() Then AttentionTo.Items.Add(drwContact("ContactID").ToString())
                strLastContactID = drwContact("ContactID").ToString()
            Next
            bizObject.Dispose()
        End If
ErrorTrap:
    End Sub

    Protected Sub BillingAttentionTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingAttentionTo.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Fetches at most one contact whose ID equals the selected value; with no row the billing
        ' fields keep their values, and a missing selection raises an error that goes to
        ' ErrorHandler when Tracing is "False".
        Dim bizObject As DataSet = CreateObject("BizClass.NET").EAGet("Contact", "*", "ContactID = '" & Replace(BillingAttentionTo.SelectedItem.Value, "'", "''") & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If bizObject.Tables(0).Rows.Count > 0 Then
            Dim drContact As DataRow = bizObject.Tables(0).Rows(0)
            BillingAddress.Text = drContact.Item("StreetAddress").ToString
            BillingPhone.Text = drContact.Item("Phone").ToString
            BillingEMail.Text = drContact.Item("EMail").ToString
            BillingCity.Text = drContact.Item("City").ToString
            ' The state is written into item 0 and selected, so a value absent from the list still
            ' shows.
            BillingState.Items(0).Text = drContact.Item("StateProv").ToString
            BillingState.Items(0).Value = drContact.Item("StateProv").ToString
            BillingState.SelectedIndex = 0
            BillingZip.Text = drContact.Item("PCode").ToString
        End If
        bizObject.Dispose()
ErrorHandler:
    End Sub

    Protected Sub ShippingInformationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShippingInformationButton.Click
        ' Page_Load is called directly, so it runs a second time in this request after ShowAddress
        ' changes.
        Session("ShowAddress") = "Shipping"
        Page_Load(sender, e)
    End Sub

    Protected Sub BillingInformationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingInformationButton.Click
        Session("ShowAddress") = "Billing"
        Page_Load(sender, e)
    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub

    ' Exports PurchaseOrder.rpt for the order in Session RecordLockPurchaseOrderID to FileName as a PDF; False when
    ' the report file is found in neither Session ReportsURL nor the page folder's Session Version folder.
    Private Function ExportPurchaseOrder(ByVal FileName As String) As Boolean
        ' A trailing backslash is added when missing, so "\\srv\reports" becomes "\\srv\reports\";
        ' if the report is not found there, the Version folder under this page's folder is tried.
        Dim strUNCTemp As String = Session("ReportsURL") & IIf(Right(Session("ReportsURL"), 1) <> "\", "\", "")
        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then strUNCTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then
            ' Chr(34) opens the VBScript string that holds the translated message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Return False
        End If
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        myReportDocument.Load(strUNCTemp & "PurchaseOrder.rpt")
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        myConnectionInfo.DatabaseName = Session("ReportDatabase")
        myConnectionInfo.ServerName = Session("ReportServerName")
        myConnectionInfo.UserID = Session("ReportDBLoginID")
        ' Each table gets the session's report server, database and login, so every table in the
        ' report logs on with them.
        For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myReportDocument.Database.Tables
            Dim myTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = myTable.LogOnInfo
            myTableLogonInfo.ConnectionInfo = myConnectionInfo
            myTable.ApplyLogOnInfo(myTableLogonInfo)
        Next
        Dim DestinationOption As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        DestinationOption.DiskFileName = FileName
        With myReportDocument.ExportOptions
            .DestinationOptions = DestinationOption
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With
        ' The order to print comes from RecordLockPurchaseOrderID, passed as the
        ' ReportPurchaseOrderID report parameter.
        Dim PurchaseOrderValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        PurchaseOrderValue.Value = Session.Item("RecordLockPurchaseOrderID")
        myReportDocument.SetParameterValue("ReportPurchaseOrderID", PurchaseOrderValue)
        ' Any old file with this name is removed first; File.Delete does nothing when the file is
        ' absent.
        System.IO.File.Delete(FileName)
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()
        Return True
    End Function

    Protected Sub PrintPurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPurchaseOrder.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo EventHandler
        ' The "N" GUID format adds 32 hex digits without hyphens, so each print writes its own
        ' temporary file.
        Dim strTempFileName As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        If Not ExportPurchaseOrder(strTempFileName) Then Exit Sub
        ' Buffered page output is cleared so the response holds only the PDF. Flush sends it
        ' before the temporary file is deleted, and SuppressContent with Response.End keeps any
        ' HTML from following it.
        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(strTempFileName)
        Response.Flush() : Response.SuppressContent = True
        System.IO.File.Delete(strTempFileName)
        Response.End()
EventHandler: Exit Sub
    End Sub

    Protected Sub EMailSupplierButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EMailSupplierButton.Click
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        ' The file name is built from the order ID, so order 42 gives PurchaseOrder42.pdf and
        ' re-exporting it replaces the same file; the redirect happens only when the export
        ' succeeded.
        If Not ExportPurchaseOrder(Environ("Temp") & "\" & "PurchaseOrder" & Session("RecordLockPurchaseOrderID") & ".pdf") Then Exit Sub
        Response.Redirect("EMailSupplier.aspx")
HandleErr:
    End Sub
End Class
