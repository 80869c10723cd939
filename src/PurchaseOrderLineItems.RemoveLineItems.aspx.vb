Imports ADODB
Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    '***********************************************************************************************************************************
    '**
    '** CODE BEHIND PAGE: PurchaseOrderLineItems.aspx
    '**
    '** This Sub handles all the processing whether the user clicks "Yes" button to confirm deletion of an item
    '** or it handles delete checking and deleting if the user selects accept in the preferences
    '
    '***********************************************************************************************************************************
    Protected Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' With tracing off, any runtime error jumps to the Exit Sub label and the user sees
        ' nothing. With tracing on, errors are raised normally.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo EventHandler
        End If

        Dim strErrorMsg As String
        Dim objEA, objUser As Object
        Dim rs As New ADODB.Recordset
        Dim datagriditem As DataGridItem
        Dim CheckBox1 As System.Web.UI.WebControls.CheckBox
        Dim loginNumericID As Integer
        Dim lngLineItemID As Long
        Dim checkedstate As Boolean

        ' Both confirm buttons are turned off before any work starts. The early Exit Sub below
        ' leaves them off.
        Yes.Enabled = False
        No.Enabled = False
        '**
        '** If delete acceptance is off in the preferences delete the item
        '**
        If Session.Item("ShowMyFavorites") = False Then
            ' Here a single item is removed, the one whose ID is held in Session SelectedLineItem.
            objEA = CreateObject("EasyAccess.Biz")
            strErrorMsg = objEA.EADelete("LineItem", "LineItemID = " & Session.Item("SelectedLineItem"), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objEA = Nothing
            '**
            '** Clear the Purchase order line items form
            '**
            If Session.Item("ShowItemCatalogue") = False Then
                ClearFields()
            Else
                ItemNumber.Text = ""
                PartNumber.Text = ""
                Description.Text = ""
                QuantityRequested.Text = ""
                ItemCost.Text = ""
                ' Status can be blanked only when something is selected. The first entry's text
                ' and value are emptied and the current choice is deselected.
                If Not IsNothing(Status.SelectedItem) Then
                    Status.Items(0).Text = ""
                    Status.Items(0).Value = ""
                    Status.SelectedItem.Selected = False
                End If
                LineItemAmount.Text = ""
                DateReceived.Text = ""
                ReceivedBy.Text = ""
                QuantityReceived.Text = ""
                ReceivedCost.Text = ""
                DBID.Text = ""

                ' Captions are looked up by a key made of the language name plus the English
                ' phrase, for example "English Add Line Item(s)".
                AddLineItem.Text = Application.Item(Session.Item("Language") & " Add Line Item(s)")
                RemoveLineItem.Text = Application.Item(Session.Item("Language") & " Remove Line Item")
                RemoveLineItem.Enabled = True
                Yes.Enabled = False
                No.Enabled = False

                ' These keys are removed before BindData so the grid comes back with no selection
                ' and on its first page.
                Session.Remove("SelectedLineItem")
                Session.Remove("HighlightedLineItem")
                Session.Remove("PurchaseOrderLineitemDatagridPage")
                BindData()
            End If
        Else
            '********************************************************************************************************
            '**
            '** User has delete acceptance turned on in the preferences, loop thru datagrid for checked items
            '** If a checked item is found, set a boolean to true
            '**
            '********************************************************************************************************
            checkedstate = False
            ' The loop only sets a flag. The deletes happen in a second pass after the user's ID
            ' is known.
            For Each datagriditem In DataGrid1.Items
                CheckBox1 = datagriditem.FindControl("CheckBox1")
                If CheckBox1.Checked Then
                    checkedstate = True
                End If
            Next
            '**
            '** If boolean is set to False, no checkbox has been checked, display error message
            '**
            If checkedstate = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                ' Leaving here skips the redirect, so the grid keeps its ticks for another try.
                Exit Sub
            End If
            '**
            '** If a checked item is found
            '** Mimic System Tracking Withdraw Action by seeing if the LoginID is a contact or an agent
            '** then go to the agent or contact object and instantiate the object in order to get a valid
            '** Agent ID or Contact ID
            '**
            loginNumericID = 0
            ' loginNumericID ends up holding the last non-null ID the query returns. If nothing
            ' matches, it stays 0, and the deletes below then filter on EAModuleID = 0.
            If Session.Item("LoginType") = "Agent" Or Session.Item("LoginType") = "LDAP-Agent" Then
                objUser = CreateObject("EasyAccess.biz")
                ' Single quotes in the login ID are doubled so the value stays inside the SQL
                ' string literal.
                rs = objUser.EAGet("Agents", "AgentIDInt", "AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", 1, "AgentIDInt Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("AgentIDInt").Value) Then
                        loginNumericID = rs.Fields("AgentIDInt").Value
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
                objUser = Nothing

            Else
                objUser = CreateObject("EasyAccess.biz")
                rs = objUser.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", 1, "Contact_ID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Contact_ID").Value) Then
                        loginNumericID = rs.Fields("Contact_ID").Value
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
                objUser = Nothing

            End If
            '**
            '** Datagrid checkbox is checked, must use EADelete from the Associate object in module.biz
            '**
            If checkedstate = True Then

                For Each datagriditem In DataGrid1.Items
                    CheckBox1 = datagriditem.FindControl("CheckBox1")
                    ' Rows whose ninth cell does not parse as a whole number are skipped silently,
                    ' so that column must hold the line item ID.
                    If CheckBox1.Checked AndAlso Long.TryParse(Trim(datagriditem.Cells(8).Text), lngLineItemID) Then
                        ' A new business object is created for each ticked row and released
                        ' straight after its delete.
                        objEA = CreateObject("EasyAccess.biz")

                        If Session.Item("LoginType") = "Agent" Or Session.Item("LoginType") = "LDAP-Agent" Then
                            ' In this branch only the association linking the ticked line item to
                            ' the current agent or contact is deleted. The LineItem row itself
                            ' stays.
                            strErrorMsg = objEA.EADelete("Association", "AssociatedEAModule = 'LineItem' and AssociatedEAModuleID = " & lngLineItemID.ToString() & " and EAModule = 'Agent' and EAModuleID = " & loginNumericID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        Else
                            strErrorMsg = objEA.EADelete("Association", "AssociatedEAModule = 'LineItem' and AssociatedEAModuleID = " & lngLineItemID.ToString() & " and EAModule = 'Contact' and EAModuleID = " & loginNumericID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        End If
                        objEA = Nothing
                    End If
                Next
            End If
        End If
        ' The redirect reloads the page fresh, which rebinds the grid and clears every checkbox.
        Response.Redirect("PurchaseOrderLineItems.aspx")
EventHandler: Exit Sub
    End Sub

    '********************************************************************************************
    '**
    '** When the user clicks the Help link button, redirect them to the help console
    '**
    '********************************************************************************************
    Protected Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    '*********************************************************************************************
    '**
    '** Print Purchase Order from data on screen
    '**
    '** Default the saved content type to PDF
    '*********************************************************************************************
    Protected Sub PrintPurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPurchaseOrder.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo EventHandler
        End If

        Dim reportParams As New CrystalDecisions.Shared.ParameterFields()
        Dim newParam As New CrystalDecisions.Shared.ParameterField()
        Dim PurchaseOrderValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim myTableLogonInfos As New CrystalDecisions.Shared.TableLogOnInfos()
        Dim myTableLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim strTempFileName As String
        Dim DestinationOption As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim ExportOption As CrystalDecisions.Shared.ExportOptions
        Dim strUNCTemp As String

        ' A trailing backslash is added when missing, so "C:\Reports" becomes "C:\Reports\" before
        ' the file name is appended.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            strUNCTemp = Session("ReportsURL") & "\"
        Else
            strUNCTemp = Session("ReportsURL")
        End If

        '********************************************************************************************************
        '** First verify report exists
        '** Report is not present in the expected directory
        '** Check the 1-Version directory set by build process
        '** If not found here, report design work is not on this system
        '********************************************************************************************************

        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then
            ' As a fallback, look in a subfolder of this page's directory named by Session
            ' Version. For example, "MSSQL" gives the page folder plus "\MSSQL\".
            strUNCTemp = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        ' This test is repeated after the fallback. Only when both places lack the file is the
        ' message shown and the print abandoned.
        If System.IO.File.Exists(strUNCTemp & "PurchaseOrder.rpt") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            myReportDocument.Load(strUNCTemp & "PurchaseOrder.rpt")
        End If


        '************************************************************************************************************
        '**
        '** Only change the database connection if the database is SQL Server
        '**
        '************************************************************************************************************
        If Session.Item("Version") = "MSSQL" Then
            myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            myConnectionInfo.DatabaseName = Session("ReportDatabase")
            myConnectionInfo.ServerName = Session("ReportServerName")
            myConnectionInfo.UserID = Session("ReportDBLoginID")
            '**
            '** Set Connection Info to the TableLogOn and Apply to Report
            '**
            myTables = myReportDocument.Database.Tables
            ' Logon info is applied table by table, because the report document takes connection
            ' details for each table.
            For Each myTable In myTables
                myTableLogonInfo = myTable.LogOnInfo
                myTableLogonInfo.ConnectionInfo = myConnectionInfo
                myTable.ApplyLogOnInfo(myTableLogonInfo)
            Next
        End If


        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        ' The file name is unique under the Temp environment folder, so every print writes to its
        ' own path.
        strTempFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

        DestinationOption = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        DestinationOption.DiskFileName = strTempFileName

        ExportOption = myReportDocument.ExportOptions

        With ExportOption
            .DestinationOptions = DestinationOption
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With



        '**
        '** Parameters are being passed to report via sub report, assign to "ReportPurchaseorderID - String" a string
        '** value of number in session object. Print a purchase order on this page only, use record lock
        '** pruchaseorderID
        '**
        newParam.ParameterFieldName = "ReportPurchaseOrderID"
        ' The report is limited to the order held in Session RecordLockPurchaseOrderID.
        PurchaseOrderValue.Value = Session.Item("RecordLockPurchaseOrderID")
        newParam.CurrentValues.Add(PurchaseOrderValue)
        reportParams.Add(newParam)

        ' The name must match the parameter defined in PurchaseOrder.rpt, or the report will not
        ' receive the value.
        myReportDocument.SetParameterValue("ReportPurchaseOrderID", PurchaseOrderValue)
        ' Export writes the PDF to strTempFileName, which is then streamed back below.
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()

        ' Any buffered page output is cleared so that the response body holds only the PDF bytes.
        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(strTempFileName)
        Response.Flush() : Response.SuppressContent = True
        ' Response.End stops the page here, so nothing after this line in the handler runs.
        System.IO.File.Delete(strTempFileName)
        Response.End()


EventHandler:
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
    End Sub

    '***********************************************************************************************************************************
    '** 
    '** CODE BEHIND PAGE: PurchaseOrderLineItems.aspx
    '**
    '**  View purchase order from data on screen
    '**
    '***********************************************************************************************************************************
    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub

    '***********************************************************************************************************************************
    '** 
    '** CODE BEHIND PAGE: PurchaseOrderLineItems.aspx
    '**
    '**  When the user selects a different product, need to track it if it such that they may want to go to the catalog definitions
    '**  and it needs to be on their disk 
    '**
    '***********************************************************************************************************************************
    Protected Sub ProductDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductDropDown.SelectedIndexChanged
        If Session.Item("Tracing") = "False" Then
            On Error GoTo EventHandler
        End If

        Dim objEA As Object
        Dim rs As New ADODB.Recordset

        Dim strSelectedProduct As String

        ' If nothing is selected, SelectedItem is Nothing and this line raises an error.
        strSelectedProduct = Trim(ProductDropDown.SelectedItem.Value)

        '**
        '** clear the item lists
        '**
        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If Not Trim(strSelectedProduct) = "" Then

            '***********************************************************************************
            '**
            '** Go to the LineItem table and get back data based on the
            '** selected product
            '**
            '***********************************************************************************

            objEA = CreateObject("EasyAccess.biz")
            ' The query matches on the product's displayed text rather than its value, and returns
            ' each distinct Tier2 once.
            rs = objEA.EASelect("select Distinct Tier2 from LineItem where Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            ' MoveFirst is called only when rows exist, because an empty recordset raises an error
            ' on it.
            If Not rs.EOF Then

                rs.MoveFirst()

            End If

            '**
            '** Get data from RS and display it in the item list for the user to view
            '**
            Do While Not rs.EOF

                ' Null and empty Tier2 values are skipped, so the blank entry added above stays
                ' the only empty choice.
                If Not IsDBNull(rs.Fields("Tier2").Value) Then
                    If Not rs.Fields("Tier2").Value = "" Then
                        VersionDropDown.Items.Add(rs.Fields("Tier2").Value)
                    End If
                End If
                rs.MoveNext()

            Loop

            rs.Close()
            objEA = Nothing


        End If
        '*************************************************************************************
        '** Added 2/18/09 Bug id -18197
        '*************************************************************************************
        Session.Remove("ShowItemCatalogue")
        ' ShowItemCatalogue is set to True and ShowMyFavorites to False. These are the flags
        ' Yes_Click reads to choose single delete and the field reset without ClearFields.
        Session.Add("ShowItemCatalogue", True)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")

        ' The grid page index is dropped so that BindData starts again on the first page.
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        BindData()

EventHandler: Exit Sub
    End Sub

End Class
