Imports System
Imports System.Data.OleDb

Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets the session keys that steer the company page: a search filter, an exact-match company
    ''' lock when one exists, and a reset grid position. It then saves pending edits and redirects.
    ''' Nothing is changed when the permission check fails.
    ''' </summary>
    Protected Sub SupplierLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupplierLookup.Click

        ' Only when Tracing is "False" are errors trapped, and the handler then just ends the sub
        ' silently. Any other value lets errors surface, which is useful while tracing.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim strMainContactName As String
        Dim lngCompanyID As Long
        Dim rstContact As New ADODB.Recordset
        Dim Result As Object
        Dim objCompany As Object

        'Check permissions
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message goes into the ErrorMessage label as a client-side VBScript block, so the
            ' browser shows it as a message box when the page renders. Exiting here leaves every
            ' company session key untouched and skips the redirect.
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Language") & " You do not have permission to view the Contact Management module." & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Trim makes a whitespace-only selection count as no supplier, so it takes the "1=1"
        ' branch.
        If Not Trim(Supplier.SelectedItem.Text) = "" Then
            Session.Remove("CompanySearchCriteria")
            ' Stores a ready-made filter with single quotes doubled, so names such as O'Neil stay
            ' valid. The Like match also finds partial names.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Supplier.SelectedItem.Text, "'", "''") & "%'")
            rstContact = New ADODB.Recordset

            ' The untrimmed display text is used, so the exact match below compares the name as it
            ' appears in the list.
            strMainContactName = Supplier.SelectedItem.Text

            objCompany = CreateObject("EasyAccess.biz")

            ' EAGet receives the table, the field list, a where clause, a row cap of 9999, a sort
            ' order and the caller's login details. The where clause uses "=", unlike the stored
            ' Like filter. For supplier "Acme", the filter also lists "Acme Tools", but a lock is
            ' set only if a company named exactly "Acme" exists.
            Result = objCompany.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(strMainContactName, "'", "''") & "'", 9999, "CompanyName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            rstContact = Result

            ' Only an exact name match sets the record lock ID and redirect flag. Otherwise only
            ' the search criteria carry over to the company page.
            If Not rstContact.EOF Then
                rstContact.MoveFirst()
                ' With several exact matches, the first row wins.
                lngCompanyID = rstContact.Fields("CompanyID").Value
                ' The ID of the matched company becomes the record lock, and CompanyRedirect is
                ' set to "True" beside it.
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lngCompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            ' The recordset is closed whether or not a row was found.
            rstContact.Close()
            objCompany = Nothing
        Else
            Session.Remove("CompanySearchCriteria")
            ' With no supplier chosen, "1=1" lists all companies.
            Session.Add("CompanySearchCriteria", "1=1")
        End If

        ' The grid type and a cleared highlight, page index and initial-load flag make the company
        ' grid open at its first page with no row highlighted.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")

        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        ' Unsaved edits are stored first, since Response.Redirect ends this response.
        SaveDirtyData()
        Response.Redirect("Company.aspx")
ErrorTrap:

    End Sub

    ''' <summary>
    ''' Rebuilds BillingAttentionTo from the contacts of the newly chosen billing company. Each
    ''' contact is listed by its ContactID.
    ''' </summary>
    Protected Sub BillingCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingCompany.SelectedIndexChanged

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim dstContact As DataSet
        Dim objContact As Object
        Dim drwContact As DataRow
        Dim strLastContactID As String = ""
        Dim strRestoreAttentionTo As String

        ' An expired session is abandoned and sent to the login page with a timeout flag, before
        ' any contact is loaded.
        If Session.Item("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The current attention-to entry stays first, followed by a blank choice, and then the
        ' contacts of the new company.
        If IsNothing(BillingCompany.SelectedItem) = False Then
            If Not IsNothing(BillingAttentionTo.SelectedItem.Text) Then
                If Not Trim(BillingAttentionTo.SelectedItem.Text) = "" Then
                    strRestoreAttentionTo = BillingAttentionTo.SelectedItem.Text
                End If
            End If
            BillingAttentionTo.Items.Clear()
            ' After Clear, index 0 holds the previous attention-to text and index 1 a blank entry.
            ' Both come ahead of the contacts.
            BillingAttentionTo.Items.Add(strRestoreAttentionTo)
            BillingAttentionTo.Items.Add("")

            ' This object returns a DataSet, so rows are read from Tables(0) rather than through a
            ' recordset.
            objContact = CreateObject("BizClass.NET")
            ' The ContactID Asc sort is what the duplicate check in the loop depends on. At most
            ' 9999 contacts are read.
            dstContact = objContact.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            For Each drwContact In dstContact.Tables(0).Rows
                ' Rows with a null ContactID are skipped and leave strLastContactID unchanged, so
                ' the rows around them are still compared.
                If Not IsDBNull(drwContact("ContactID")) Then
                    ' Rows are sorted by ContactID, so duplicates sit next to each other and
                    ' comparing with the previous ID drops them.
                    If strLastContactID <> drwContact("ContactID").ToString() Then
                        ' Adding a string gives the item the same text and value.
                        ' BillingAttentionTo_SelectedIndexChanged relies on this, because it reads
                        ' the value back as a ContactID.
                        BillingAttentionTo.Items.Add(drwContact("ContactID").ToString())
                    End If
                    strLastContactID = drwContact("ContactID").ToString()
                End If
            Next
            dstContact.Dispose()
            objContact = Nothing
        End If
ErrorTrap:
    End Sub

    Protected Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        ' Unsaved edits are stored before leaving the page.
        SaveDirtyData()
        Response.Redirect("PurchaseOrderApprovals.aspx")
    End Sub
    ' The events below had no handler; each does what the page's own twins do (AttentionTo_SelectedIndexChanged,
    ' BillingCompany_SelectedIndexChanged, PurchaseOrderPreview.EMailSupplierButton_Click,
    ' PurchaseOrderLineItems.PrintPurchaseOrder_Click).
    Protected Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim strLastContactID As String = ""
        Dim strRestoreAttentionTo As String = ""
        If IsNothing(Company.SelectedItem) = False Then
            ' Unlike the billing handler, the restored text is trimmed and defaults to "". With no
            ' prior selection, index 0 is therefore blank.
            If Not IsNothing(AttentionTo.SelectedItem) Then strRestoreAttentionTo = Trim(AttentionTo.SelectedItem.Text)
            AttentionTo.Items.Clear()
            AttentionTo.Items.Add(strRestoreAttentionTo)
            AttentionTo.Items.Add("")
            Dim bizObject As DataSet = CreateObject("BizClass.NET").EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            For Each drwContact As DataRow In bizObject.Tables(0).Rows
                ' The same adjacency check as the billing handler applies, which works because
                ' rows come sorted by ContactID.
                If strLastContactID <> drwContact("ContactID").ToString() Then AttentionTo.Items.Add(drwContact("ContactID").ToString())
                strLastContactID = drwContact("ContactID").ToString()
            Next
            bizObject.Dispose()
        End If
ErrorTrap:
    End Sub

    ''' <summary>
    ''' Fills the billing address, phone, e-mail, city, state and postcode from the contact whose
    ''' ContactID is the selected item's value.
    ''' </summary>
    Protected Sub BillingAttentionTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingAttentionTo.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The row cap is 1, so only one contact row is read even if the ID matched several.
        Dim bizObject As DataSet = CreateObject("BizClass.NET").EAGet("Contact", "*", "ContactID = '" & Replace(BillingAttentionTo.SelectedItem.Value, "'", "''") & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no matching contact, the billing fields keep their current values.
        If bizObject.Tables(0).Rows.Count > 0 Then
            Dim drContact As DataRow = bizObject.Tables(0).Rows(0)
            BillingAddress.Text = drContact.Item("StreetAddress").ToString
            BillingPhone.Text = drContact.Item("Phone").ToString
            BillingEMail.Text = drContact.Item("EMail").ToString
            BillingCity.Text = drContact.Item("City").ToString
            ' The first state item is overwritten with the contact's StateProv and then selected.
            ' This shows the value even when it is not among the list's entries, but BillingState
            ' must already hold at least one item.
            BillingState.Items(0).Text = drContact.Item("StateProv").ToString
            BillingState.Items(0).Value = drContact.Item("StateProv").ToString
            BillingState.SelectedIndex = 0
            BillingZip.Text = drContact.Item("PCode").ToString
        End If
        bizObject.Dispose()
ErrorHandler:
    End Sub

    Protected Sub ShippingInformationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShippingInformationButton.Click
        ' Page_Load runs again after the flag changes, so it sees "Shipping" within this same
        ' postback.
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
        ' Pending edits are saved before the preview page loads.
        SaveDirtyData()
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub

    ' Exports PurchaseOrder.rpt for the order in Session RecordLockPurchaseOrderID to FileName as a PDF; False when
    ' the report file is found in neither Session ReportsURL nor the page folder's Session Version folder.
    Private Function ExportPurchaseOrder(ByVal FileName As String) As Boolean
        ' Adds a trailing backslash only when one is missing. "D:\Reports" becomes "D:\Reports\",
        ' while "D:\Reports\" is left as is.
        Dim strUNCTemp As String = Session("ReportsURL") & IIf(Right(Session("ReportsURL"), 1) <> "\", "\", "")
        ' The fallback path is the Version folder under the page's own directory.
        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then strUNCTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Return False
        End If
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        myReportDocument.Load(strUNCTemp & "PurchaseOrder.rpt")
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        ' These credentials are applied to every table in the report, so each table connects with
        ' the session's report login rather than the details stored in the file.
        myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        myConnectionInfo.DatabaseName = Session("ReportDatabase")
        myConnectionInfo.ServerName = Session("ReportServerName")
        myConnectionInfo.UserID = Session("ReportDBLoginID")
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
        Dim PurchaseOrderValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        ' The report's ReportPurchaseOrderID parameter gets the currently locked purchase order.
        PurchaseOrderValue.Value = Session.Item("RecordLockPurchaseOrderID")
        myReportDocument.SetParameterValue("ReportPurchaseOrderID", PurchaseOrderValue)
        ' File.Delete does not throw for a missing file. The export therefore always writes a new
        ' file, whether or not an earlier one exists.
        System.IO.File.Delete(FileName)
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()
        ' True is returned only after Export has written the file. The caller uses this to decide
        ' whether to go on.
        Return True
    End Function

    Protected Sub PrintPurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPurchaseOrder.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo EventHandler
        ' The GUID in "N" format adds 32 hex digits without hyphens, so concurrent prints never
        ' share a temp file.
        Dim strTempFileName As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        ' When the report is missing, ExportPurchaseOrder has already filled ErrorMessage, so the
        ' handler simply stops.
        If Not ExportPurchaseOrder(strTempFileName) Then Exit Sub
        ' Clearing the buffer removes any page markup written so far, so only PDF bytes reach the
        ' browser.
        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(strTempFileName)
        ' SuppressContent stops anything further being appended. The temp file is deleted only
        ' after Flush has sent its contents.
        Response.Flush() : Response.SuppressContent = True
        System.IO.File.Delete(strTempFileName)
        Response.End()
' Trapped errors land here and the handler ends without a message.
EventHandler: Exit Sub
    End Sub

    Protected Sub EMailSupplierButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EMailSupplierButton.Click
        If Session("Tracing") = "False" Then On Error GoTo HandleErr
        ' The file name depends only on the order ID. Order 42 gives PurchaseOrder42.pdf, and each
        ' export replaces the last one for that order. The redirect happens only after a
        ' successful export.
        If Not ExportPurchaseOrder(Environ("Temp") & "\" & "PurchaseOrder" & Session("RecordLockPurchaseOrderID") & ".pdf") Then Exit Sub
        Response.Redirect("EMailSupplier.aspx")
HandleErr:
    End Sub
End Class
