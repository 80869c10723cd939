' Handles the purchase-order catalogue page's events. These clear the catalogue selection, delete
' a line item after a Yes/No confirmation, print the purchase order as a PDF, and drive four
' cascading drop-down lists. Handlers share state through Session keys such as
' SelectedCatalogueLineItem, PurchaseOrderCatalogueHighlightedLineItem,
' PurchaseOrderCatalogueItemDatagridPage and ShowItemCatalogue, and they usually reset these
' before a rebind or redirect. The cascade runs Product, then Version, then Platform, then
' Database, and each level empties the lists below it. Data is read and deleted through a
' late-bound COM object from CreateObject, whose EASelect returns an ADODB recordset.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports ADODB
Imports System.IO
Imports System.Drawing.Color
Imports System.Data.SqlClient


Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns to the line-item view. ShowItemCatalogue is set to False, the selection, highlight
    ''' and grid-page keys are dropped, and the page is reloaded by a redirect.
    ''' </summary>
    Protected Sub ShowPOLineItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPOLineItems.Click
        ' Errors are trapped only when Tracing is exactly "False". A runtime error then jumps to
        ' PROC_EXIT and the handler just exits. Any other Tracing value leaves errors to surface
        ' as exceptions.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        ' Remove followed by Add replaces the flag. Yes_Click reads this False value to choose its
        ' ClearFields branch.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Session.Remove("SelectedCatalogueLineItem")
        Session.Remove("SelectedCatalogueLineItem")
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        Response.Redirect("PurchaseOrderCatalogue.aspx")

PROC_EXIT:
        Exit Sub

    End Sub

    ''' <summary>
    ''' For LDAP logins the agent ID is replaced by the login-type string, so the check is made for
    ''' the LDAP role rather than the individual agent. If a trapped error occurs, the function
    ''' returns its default value of False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        ' The object is late-bound, so CheckPermissions and its arguments are resolved only at run
        ' time.
        Dim objConfig As Object = CreateObject("EasyAccess.biz")

        CheckPermissions = objConfig.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objConfig = Nothing

PROC_EXIT:
        Exit Function

    End Function

    ''' <summary>
    ''' Confirms removal of the line item whose ID is held in Session("SelectedCatalogueLineItem").
    ''' After the delete, the handler resets the view and reloads the page.
    ''' </summary>
    Protected Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        Dim strResult As String
        Dim rs As New ADODB.Recordset


        ' The buttons are disabled before the delete. If an error stops the handler before the
        ' redirect, the page renders with them inactive.
        Yes.Enabled = False
        No.Enabled = False


        Dim objConfig As Object = CreateObject("EasyAccess.Biz")
        strResult = objConfig.EADelete("LineItem", "LineItemID = " & Session("SelectedCatalogueLineItem"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objConfig = Nothing

        ' In line-item view the fields are reset by ClearFields. In catalogue view each detail
        ' field is blanked here, and the grid state is dropped and rebound.
        If Session("ShowItemCatalogue") = False Then

            ClearFields()

        Else

            ItemNumber.Text = ""
            PartNumber.Text = ""
            Description.Text = ""
            QuantityRequested.Text = ""
            ItemCost.Text = ""
            ' The first Status item is blanked and the selection cleared only when an item is
            ' selected. This assumes Items(0) exists in that case.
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


            ' Captions come from Application text keyed by the language prefix. For example,
            ' Language "EN" gives the key "EN Add Line Item".
            AddLineItem.Text = Application(Session("Language") & " Add Line Item")
            RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
            RemoveLineItem.Enabled = True
            Yes.Enabled = False
            No.Enabled = False

            Session.Remove("SelectedCatalogueLineItem")
            Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
            Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
            BindData()


        End If

        ' Both branches end with this redirect, so the new request rebuilds the page from session
        ' state.
        Response.Redirect("PurchaseOrderCatalogue.aspx")

PROC_EXIT:
        Exit Sub

    End Sub

    Protected Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Exports the PurchaseOrder report for the locked purchase order to a temporary PDF, streams
    ''' that PDF as the whole response, then deletes the file.
    ''' </summary>
    Protected Sub PrintPurchaseOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPurchaseOrder.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        Dim crReportDocument As ReportDocument

        Dim crTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim crTable As CrystalDecisions.CrystalReports.Engine.Table

        Dim crParameterFields As New ParameterFields
        Dim crParameterfield As New ParameterField
        Dim crParameterDiscreteValue As New ParameterDiscreteValue


        Dim crTableLogOnInfos As New TableLogOnInfos
        Dim crTableLogonInfo As New TableLogOnInfo
        Dim crConnectionInfo As New ConnectionInfo

        Dim strPath As String
        Dim ReportsPath As String

        crReportDocument = New ReportDocument

        ' A trailing backslash is ensured. For example, ReportsURL "C:\Reports" becomes
        ' "C:\Reports\" and the file looked for is "C:\Reports\PurchaseOrder.rpt".
        If Right(Session("ReportsURL"), 1) <> ("\") Then
            ReportsPath = Session("ReportsURL") & "\"
        Else
            ReportsPath = Session("ReportsURL")
        End If
        ' The fallback is a folder under the application root named by Version. With Version
        ' "MSSQL" that is MapPath(".") & "\MSSQL\".
        If Not File.Exists(ReportsPath + "PurchaseOrder" + ".rpt") Then
            ReportsPath = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If Not File.Exists(ReportsPath + "PurchaseOrder" + ".rpt") Then
            ' When the file is in neither place, a client-side VBScript MsgBox block is written
            ' into the ErrorMessage label. The message text is looked up in Application by
            ' language.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        crReportDocument.Load(ReportsPath + "PurchaseOrder" + ".rpt")

        ' Only the MSSQL version gets each report table repointed to the session's report server,
        ' database and credentials. Other versions keep the logon stored in the .rpt file.
        If Session("Version") = "MSSQL" Then
            crConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            crConnectionInfo.DatabaseName = Session("ReportDatabase")
            crConnectionInfo.ServerName = Session("ReportServerName")
            crConnectionInfo.UserID = Session("ReportDBLoginID")
            crTables = crReportDocument.Database.Tables
            For Each crTable In crTables
                crTableLogonInfo = crTable.LogOnInfo
                crTableLogonInfo.ConnectionInfo = crConnectionInfo
                crTable.ApplyLogOnInfo(crTableLogonInfo)
            Next

        End If

        CrystalReportViewer1.DisplayGroupTree = False

        CrystalReportViewer1.DisplayToolbar = False

        ' Every export writes to its own file name in the Temp folder. It is streamed to the
        ' client and then deleted.
        strPath = Environ("Temp") + "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"


        Dim diskOpts As New DiskFileDestinationOptions
        diskOpts.DiskFileName = strPath

        With crReportDocument.ExportOptions
            .DestinationOptions = diskOpts
            .ExportDestinationType = ExportDestinationType.DiskFile
            .ExportFormatType = ExportFormatType.PortableDocFormat
        End With

        crParameterField.ParameterFieldName = "ReportPurchaseOrderID"
        crParameterDiscreteValue.Value = Session("RecordLockPurchaseOrderCatalogueID")
        crParameterField.CurrentValues.Add(crParameterDiscreteValue)
        crParameterFields.Add(crParameterField)

        ' The purchase-order ID from Session("RecordLockPurchaseOrderCatalogueID") reaches the
        ' report through SetParameterValue.
        crReportDocument.SetParameterValue("ReportPurchaseOrderID", crParameterDiscreteValue)
        ' The report is exported, closed and disposed before the file is read back for the
        ' response.
        crReportDocument.Export()
        crReportDocument.Close()
        crReportDocument.Dispose()

        ' Clear removes any page markup already buffered, so the response carries only the PDF
        ' bytes.
        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(strPath)
        ' SuppressContent stops further page output after the flush. The temporary file is deleted
        ' only after the flush has sent the content.
        Response.Flush() : Response.SuppressContent = True
        File.Delete(strPath)
        Response.End()


PROC_EXIT:
        ' On the error path the report document is released if it was created, so the loaded
        ' report is not left open.
        If Err.Number <> 0 AndAlso Not crReportDocument Is Nothing Then crReportDocument.Close() : crReportDocument.Dispose()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Changing company drops the selection keys and resets the grid to its first page before
    ''' BindData. The new company's list then starts on page 1 with nothing highlighted.
    ''' </summary>
    Protected Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If

        Session.Remove("SelectedCatalogueLineItem")
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        DataGrid1.CurrentPageIndex = 0
        BindData()


PROC_EXIT:
        Exit Sub

    End Sub

    Protected Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub


    ''' <summary>
    ''' Rebuilds the Version list for the chosen product. Version, Platform and Database are each
    ''' first reduced to a single blank item.
    ''' </summary>
    Protected Sub ProductDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        ' A missing LoggedIn key counts as a session timeout and sends the user to the login page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim astrFilterValue(4) As Object


        Dim strProduct = Trim(ProductDropDown.SelectedItem.Value)

        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        ' A blank product leaves all three lower lists holding only the blank item.
        If Not Trim(strProduct) = "" Then

            Dim objConfig As Object = CreateObject("EasyAccess.biz")
            ' Quotes in the product text are doubled before it goes into the SQL literal. For
            ' example, "O'Brien" becomes 'O''Brien'.
            rs = objConfig.EASelect("select Distinct Tier2 from LineItem where Tier1 = '" + Replace(ProductDropDown.SelectedItem.Text, "'", "''") + "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF

                ' Null and empty Tier2 values are skipped, so the list holds the blank item plus
                ' each non-empty distinct version.
                If Not IsDBNull(rs.Fields("Tier2").Value) Then


                    If rs.Fields("Tier2").Value <> "" Then
                        VersionDropDown.Items.Add(rs.Fields("Tier2").Value)
                    End If

                End If


                rs.MoveNext()
            Loop

            rs.Close()
            objConfig = Nothing

        End If

        Product.Text = ProductDropDown.SelectedItem.Text


PROC_EXIT:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Fills the Platform list with the distinct non-empty Tier3 values for the selected product
    ''' and version, then records the chosen version in Version.Text.
    ''' </summary>
    Protected Sub VersionDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset


        Dim objConfig As Object = CreateObject("EasyAccess.biz")
        rs = objConfig.EASelect("select Distinct Tier3 from LineItem where Tier1 = '" + Replace(ProductDropDown.SelectedItem.Text, "'", "''") + "' and Tier2 = '" + Replace(VersionDropDown.SelectedItem.Text, "'", "''") + "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' When no platforms match, both lists are reset to the blank item and the handler returns;
        ' Version.Text is not updated.
        If rs.EOF Then
            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add("")
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            rs.Close()
            objConfig = Nothing
            Exit Sub
        End If

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF

            ' Rows whose Tier3 is null or empty add nothing to the list.
            If Not IsDBNull(rs.Fields("Tier3").Value) Then

                If rs.Fields("Tier3").Value <> "" Then
                    PlatformDropDown.Items.Add(rs.Fields("Tier3").Value)
                End If

            End If
            rs.MoveNext()
        Loop

        rs.Close()
        objConfig = Nothing

        Version.Text = VersionDropDown.SelectedItem.Text


PROC_EXIT:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Fills the Database list with the distinct non-empty Tier4 values matching all three selected
    ''' tiers, then sets Platform.Text from the selected item's Value.
    ''' </summary>
    Protected Sub PlatformDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlatformDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_EXIT
        End If


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim astrFilterValue(4) As Object
        Dim rs As New ADODB.Recordset

        ' These trimmed values are placed in astrFilterValue. The query below is built from the
        ' SelectedItem.Text of each list.
        astrFilterValue(0) = Trim(ProductDropDown.SelectedItem.Value)
        astrFilterValue(1) = Trim(VersionDropDown.SelectedItem.Value)
        astrFilterValue(2) = Trim(PlatformDropDown.SelectedItem.Value)
        astrFilterValue(3) = ""


        Dim objConfig As Object = CreateObject("EasyAccess.biz")
        rs = objConfig.EASelect("select Distinct Tier4 from LineItem where Tier1 = '" + Replace(ProductDropDown.SelectedItem.Text, "'", "''") + "' and Tier2 = '" + Replace(VersionDropDown.SelectedItem.Text, "'", "''") + "' and Tier3 = '" + Replace(PlatformDropDown.SelectedItem.Text, "'", "''") + "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' When no databases match, the database list is reset to the blank item and the handler
        ' returns early; Platform.Text stays unchanged.
        If rs.EOF Then
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            rs.Close()
            objConfig = Nothing
            Exit Sub
        End If

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF

            If Not IsDBNull(rs.Fields("Tier4").Value) Then

                If rs.Fields("Tier4").Value <> "" Then
                    DatabaseDropDown.Items.Add(rs.Fields("Tier4").Value)
                End If

            End If
            rs.MoveNext()
        Loop


        rs.Close()
        objConfig = Nothing

        Platform.Text = PlatformDropDown.SelectedItem.Value


PROC_EXIT:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Copies the trimmed selected value into Database.Text. There are no further lists below this
    ''' one to refresh.
    ''' </summary>
    Protected Sub DatabaseDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseDropDown.SelectedIndexChanged
        Database.Text = Trim(DatabaseDropDown.SelectedItem.Value)
    End Sub


End Class
