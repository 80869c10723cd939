Imports ADODB
Imports System.Data
Imports System.Data.SqlClient

Partial Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page


    Protected Sub SupplierLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplierLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim CompanyID As Long
        Dim CompanyName As String

        Dim objADO As Object
        Dim objRS As ADODB.Recordset

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        If Trim(Supplier.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Supplier.SelectedItem.Text, "'", "''") & "%'")

            objRS = New ADODB.Recordset
            CompanyName = Supplier.SelectedItem.Text

            objADO = CreateObject("EasyAccess.biz")

            objRS = objADO.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            If objRS.EOF = False Then

                objRS.MoveFirst()
                CompanyID = objRS.Fields("CompanyID").Value

                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)

                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If

            objRS.Close()
            objADO = Nothing

        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")

        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        SaveDirtyData()

        Response.Redirect("Company.aspx")
        Exit Sub
ErrorHandler:
    End Sub
    Protected Sub BillingCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BillingCompany.SelectedIndexChanged
        Dim strSelected As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim objXMLDoc As DataSet
        Dim intTotalRecords As Object = 0
        Dim objADO As Object
        Dim objRow As DataRow
        Dim strLastContactID As String = ""

        If Not IsNothing(BillingCompany.SelectedItem) Then
            If Not IsNothing(BillingAttentionTo.SelectedItem.Text) Then
                If Trim(BillingAttentionTo.SelectedItem.Text) <> "" Then
                    strSelected = BillingAttentionTo.SelectedItem.Text
                End If
            End If
            BillingAttentionTo.Items.Clear()
            BillingAttentionTo.Items.Add(strSelected)
            BillingAttentionTo.Items.Add("")

            objADO = CreateObject("BizClass.NET")

            objXMLDoc = objADO.EAGet("Contact", "ContactID",
                                     "CompanyName = '" & Replace(BillingCompany.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc",
                                     Session("LoginType"), Session("LoginID"), Session.SessionID)


            For Each objRow In objXMLDoc.Tables(0).Rows
                If Not IsDBNull(objRow("ContactID").ToString) Then
                    If strLastContactID <> objRow("ContactID").ToString Then
                        BillingAttentionTo.Items.Add(objRow("ContactID").ToString)
                    End If
                    strLastContactID = objRow("ContactID").ToString
                End If
            Next

            objXMLDoc.Dispose()
            objADO = Nothing
        End If
        Exit Sub

ErrorHandler:

    End Sub

End Class
