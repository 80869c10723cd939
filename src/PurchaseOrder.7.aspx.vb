Imports System
Imports System.Data.OleDb

Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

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
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Language") & " You do not have permission to view the Contact Management module." & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not Trim(Supplier.SelectedItem.Text) = "" Then
            Session.Remove("CompanySearchCriteria")
            ' Stores a ready-made filter with single quotes doubled, so names such as O'Neil stay
            ' valid. The Like match also finds partial names.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Supplier.SelectedItem.Text, "'", "''") & "%'")
            rstContact = New ADODB.Recordset

            strMainContactName = Supplier.SelectedItem.Text

            objCompany = CreateObject("EasyAccess.biz")

            Result = objCompany.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(strMainContactName, "'", "''") & "'", 9999, "CompanyName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            rstContact = Result

            ' Only an exact name match sets the record lock ID and redirect flag. Otherwise only
            ' the search criteria carry over to the company page.
            If Not rstContact.EOF Then
                rstContact.MoveFirst()
                ' With several exact matches, the first row wins.
                lngCompanyID = rstContact.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lngCompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            rstContact.Close()
            objCompany = Nothing
        Else
            Session.Remove("CompanySearchCriteria")
            ' With no supplier chosen, "1=1" lists all companies.
            Session.Add("CompanySearchCriteria", "1=1")
        End If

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

    Protected Sub BillingCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingCompany.SelectedIndexChanged

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim dstContact As DataSet
        Dim lngClosingTimeCriteriaAttentionTo As Long = 0
        Dim objContact As Object
        Dim drwContact As DataRow
        Dim strLastContactID As String = ""
        Dim strRestoreAttentionTo As String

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
            BillingAttentionTo.Items.Add(strRestoreAttentionTo)
            BillingAttentionTo.Items.Add("")

            objContact = CreateObject("BizClass.NET")
            dstContact = objContact.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            For Each drwContact In dstContact.Tables(0).Rows
                If Not IsDBNull(drwContact("ContactID").ToString()) Then
                    ' Rows are sorted by ContactID, so duplicates sit next to each other and
                    ' comparing with the previous ID drops them.
                    If strLastContactID <> drwContact("ContactID").ToString() Then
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
End Class
