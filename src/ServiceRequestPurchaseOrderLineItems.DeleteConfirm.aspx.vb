Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO

Partial Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Confirms a pending delete, and the path depends on the view. Outside the favourites view, it
    ''' deletes the LineItem row whose id is held in Session("SelectedLineItem"). In the favourites
    ''' view, it deletes the user's Association rows for each ticked grid row. Both paths end by
    ''' redirecting back to this page, unless nothing is ticked or an error is trapped.
    ''' </summary>
    Protected Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' When Tracing is "False", an error jumps to ErrorHandler, which is empty. The handler
        ' then ends without reaching the redirect.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim deleteResult As String
        Dim AgentCounter As Integer
        Dim bizObject
        Dim rdoContact As New ADODB.Recordset

        Yes.Enabled = False
        No.Enabled = False

        ' The other handlers store ShowMyFavorites as a Boolean. False selects the single-item
        ' delete of a catalogue or order line item.
        If Session("ShowMyFavorites") = False Then

            bizObject = CreateObject("EasyAccess.Biz")
            ' The id is concatenated without quotes, so the session value must be a numeric
            ' LineItemID.
            deleteResult = bizObject.EADelete("LineItem", "LineItemID = " & Session("SelectedLineItem"), _
                                         Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

            ' With the catalogue hidden, ClearFields resets the form. With the catalogue shown,
            ' the fields are blanked one by one below and the grid is rebound.
            If Session("ShowItemCatalogue") = False Then
                ClearFields()
            Else
                ItemNumber.Text = ""
                PartNumber.Text = ""
                Description.Text = ""
                QuantityRequested.Text = ""
                ItemCost.Text = ""
                ' This runs only when a status is selected. The first Status item is blanked, then
                ' the selection is cleared so no status shows as chosen.
                If IsNothing(Status.SelectedItem) = False Then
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
                ' Enable / disable the buttons on the click of Delete.
                AddLineItem.Text = Application.Item(Session("Language") & " Add Line Item(s)")
                RemoveLineItem.Text = Application.Item(Session("Language") & " Remove Line Item")
                RemoveLineItem.Enabled = True
                Yes.Enabled = False
                No.Enabled = False
                ' Selection, highlight and stored grid page are dropped because they may point at
                ' the row that was just deleted.
                Session.Remove("SelectedLineItem")
                Session.Remove("HighlightedLineItem")
                Session.Remove("PurchaseOrderLineitemDatagridPage")
                BindData()
            End If
        Else
            Dim chkbox As CheckBox
            Dim dr As DataGridItem
            Dim atleastonechecked As Boolean = False

            ' This first pass only checks whether any row is ticked. No Association row is deleted
            ' unless at least one is.
            For Each dr In DataGrid1.Items
                chkbox = CType(dr.FindControl("CheckBox1"), CheckBox)
                If chkbox.Checked = True Then
                    atleastonechecked = True
                End If
            Next

            If atleastonechecked = False Then
                ' The text is looked up in Application under a key prefixed with the session
                ' language and shown as a client-side VBScript MsgBox. Exit Sub skips the
                ' redirect, so the page and its ticks stay as they were.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                Application.Item(Session("Language") & " Please select a line item to delete") & _
                " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If


            ' AgentCounter holds the user's numeric Agent or Contact id. It stays 0 if no row or
            ' only nulls come back.
            AgentCounter = 0

            If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") Then
                ' Code added to implement LDAP login
                bizObject = CreateObject("EasyAccess.biz")
                rdoContact = bizObject.EAGet("Agents", "AgentIDInt", "AgentID = '" & _
                    Replace(Session("LoginID"), "'", "''") & "'", 1, "AgentIDInt Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' Each returned row overwrites AgentCounter. The last non-null AgentIDInt in
                ' ascending order is therefore kept.
                Do While rdoContact.EOF = False
                    If IsDBNull(rdoContact.Fields("AgentIDInt").Value) = False Then
                        AgentCounter = rdoContact.Fields("AgentIDInt").Value
                    End If
                    rdoContact.MoveNext()
                Loop

                rdoContact.Close()
                bizObject = Nothing
            Else
                bizObject = CreateObject("EasyAccess.biz")
                rdoContact = bizObject.EAGet("Contact", "Contact_ID", "ContactID = '" & _
                    Replace(Session("LoginID"), "'", "''") & "'", 1, "Contact_ID Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The contact branch works like the agent branch, keeping the last non-null
                ' Contact_ID.
                Do While rdoContact.EOF = False
                    If IsDBNull(rdoContact.Fields("Contact_ID").Value) = False Then
                        AgentCounter = rdoContact.Fields("Contact_ID").Value
                    End If
                    rdoContact.MoveNext()
                Loop

                rdoContact.Close()
                bizObject = Nothing
            End If

            ' This test always passes here, because the False case already exited above.
            If atleastonechecked = True Then
                For Each dr In DataGrid1.Items
                    chkbox = CType(dr.FindControl("CheckBox1"), CheckBox)

                    If chkbox.Checked = True Then
                        bizObject = CreateObject("EasyAccess.biz")
                        ' Every Association row matching all four fields is deleted, whatever its
                        ' association type or description. For example, agent id 42 and line item
                        ' 17 in grid column 8 give "AssociatedEAModule = 'LineItem' and
                        ' AssociatedEAModuleID = 17 and EAModule = 'Agent' and EAModuleID = 42".
                        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
                            ' Code added to implement LDAP login
                            deleteResult = bizObject.EADelete("Association", "AssociatedEAModule = " & _
                                "'LineItem'" & " and AssociatedEAModuleID = " & dr.Cells(8).Text & _
                                " and EAModule = 'Agent' and EAModuleID = " & CStr(AgentCounter), _
                                Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Else
                            deleteResult = bizObject.EADelete("Association", "AssociatedEAModule = " & _
                                "'LineItem'" & " and AssociatedEAModuleID = " & dr.Cells(8).Text & _
                                " and EAModule = 'Contact' and EAModuleID = " & CStr(AgentCounter), _
                                Session("LoginType"), Session("LoginID"), Session.SessionID)
                        End If

                        bizObject = Nothing
                    End If
                Next
            End If
        End If

        ' Reloading the page rebuilds it from the session flags set above. Both the single-item
        ' and favourites paths end here.
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")

ErrorHandler:

    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Exports the PurchaseOrder report for the locked purchase order to a temporary PDF. The file
    ''' is streamed to the browser as the whole response and then deleted from disk.
    ''' </summary>
    Protected Sub PrintPurchaseOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPurchaseOrder.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim rptReport As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim ReportTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim TableLogOnInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim TableLogOnInfos As CrystalDecisions.Shared.TableLogOnInfos
        Dim ConInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim ReportTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim parameterFields As New CrystalDecisions.Shared.ParameterFields()
        Dim pf As New CrystalDecisions.Shared.ParameterField()
        Dim ds As New CrystalDecisions.Shared.ParameterDiscreteValue()
        ' CrystalReports file is read from the 'ReportsURL' setting
        TableLogOnInfos = New CrystalDecisions.Shared.TableLogOnInfos()
        TableLogOnInfo = New CrystalDecisions.Shared.TableLogOnInfo()
        ConInfo = New CrystalDecisions.Shared.ConnectionInfo()
        rptReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument()

        Dim reportURL As String
        ' A trailing backslash is added so the file name can be appended directly. For example,
        ' "D:\Reports" becomes "D:\Reports\", while "D:\Reports\" is kept as it is.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            reportURL = Session("ReportsURL") & "\"
        Else
            reportURL = Session("ReportsURL")
        End If

        ' If the configured folder lacks PurchaseOrder.rpt, a folder named after
        ' Session("Version") under the page's directory is tried next. If both lack the file, a
        ' MsgBox is shown and nothing is exported.
        If Not System.IO.File.Exists(reportURL & "PurchaseOrder.rpt") Then
            reportURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If Not System.IO.File.Exists(reportURL & "PurchaseOrder.rpt") Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & _
             " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        rptReport.Load(reportURL & "PurchaseOrder.rpt")

        ' Only the MSSQL version replaces each table's logon with the report server, database and
        ' credentials from the session. Other versions keep the connection stored in the report
        ' file.
        If Session("Version") = "MSSQL" Then
            ConInfo.Password = Session("ReportDBLoginIDPassword")
            ConInfo.DatabaseName = Session("ReportDatabase")
            ConInfo.ServerName = Session("ReportServerName")
            ConInfo.UserID = Session("ReportDBLoginID")

            ReportTables = rptReport.Database.Tables
            For Each ReportTable In ReportTables
                TableLogOnInfo = ReportTable.LogOnInfo
                TableLogOnInfo.ConnectionInfo = ConInfo
                ReportTable.ApplyLogOnInfo(TableLogOnInfo)
            Next
        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        ' Guid format "N" is 32 hex digits without hyphens. This gives each export its own file
        ' name in the Temp folder, so two requests do not write to the same file.
        Dim tempFile As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        Dim fileOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        fileOptions.DiskFileName = tempFile

        Dim exportOptions As CrystalDecisions.Shared.ExportOptions = rptReport.ExportOptions
        With exportOptions
            .DestinationOptions = fileOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        pf.ParameterFieldName = "ReportPurchaseOrderID"
        ' The report's purchase order id comes from the record-lock session value, not from the
        ' grid or form.
        ds.Value = Session("RecordLockPurchaseOrderID")
        pf.CurrentValues.Add(ds)
        parameterFields.Add(pf)

        rptReport.SetParameterValue("ReportPurchaseOrderID", ds)
        ' Export writes the PDF to tempFile using the disk and format options set above. The
        ' report is closed and disposed before the file is sent.
        rptReport.Export()
        rptReport.Close()
        rptReport.Dispose()

        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"

        Response.WriteFile(tempFile)
        ' SuppressContent after Flush keeps the page's own markup out of the PDF response. The
        ' temp file is deleted after its bytes are flushed, and Response.End stops the page.
        Response.Flush() : Response.SuppressContent = True

        System.IO.File.Delete(tempFile)
        Response.End()

ErrorHandler:
        ' On a trapped error, the report document is closed and disposed if it was created, so the
        ' loaded report is released.
        If Err.Number <> 0 AndAlso Not rptReport Is Nothing Then rptReport.Close() : rptReport.Dispose()

    End Sub

    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderPreview.aspx")
    End Sub

    ''' <summary>
    ''' Starts the product, version, platform and database cascade. All three lower lists are reset
    ''' to a single blank item, then the version list is filled with the distinct Tier2 values for
    ''' the chosen Tier1 product.
    ''' </summary>
    Protected Sub ProductDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductDropDown.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim bizObject
        Dim rsProductCatalogue As New ADODB.Recordset
        Dim strProductName As String

        ' The blank test uses the item's Value, but the query filters on its Text.
        strProductName = Trim(ProductDropDown.SelectedItem.Value)

        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        ' A blank product skips the query. It still switches to the catalogue view, resets the
        ' selection state and rebinds the grid.
        If Trim(strProductName) = "" Then
            GoTo SkipSelect
        End If

        bizObject = CreateObject("EasyAccess.biz")

        rsProductCatalogue = bizObject.EASelect("select Distinct Tier2 from LineItem where Tier1 = '" & _
            Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "'", _
            Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rsProductCatalogue.EOF = False Then
            rsProductCatalogue.MoveFirst()
        End If

        Do While rsProductCatalogue.EOF = False
            ' Null and empty Tier2 values are skipped, so only the leading blank item means no
            ' version.
            If IsDBNull(rsProductCatalogue.Fields("Tier2").Value) = False Then
                If rsProductCatalogue.Fields("Tier2").Value <> "" Then
                    VersionDropDown.Items.Add(rsProductCatalogue.Fields("Tier2").Value)
                End If
            End If
            rsProductCatalogue.MoveNext()
        Loop
        rsProductCatalogue.Close()
        bizObject = Nothing

SkipSelect:
        ' Item Catalogue
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        ' Highlight, selection and stored grid page refer to rows from the previous filter. They
        ' are dropped before BindData shows the new catalogue.
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        BindData()

ErrorHandler:
    End Sub

End Class
