Imports Core.Group
Imports Core.Admin
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Group
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the group information report for the name in GroupName, exports it to a uniquely
    ''' named PDF in the temp folder, sends that file to the browser and then deletes it.
    ''' </summary>
    Private Sub PrintGroupInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintGroupInfo.Click
        ' Errors are trapped only when Tracing is exactly "False". With any other value they
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim paramFields As New ParameterFields
        Dim paramField As New ParameterField
        Dim paramDVal As New ParameterDiscreteValue
        Dim myTableLogonInfos As TableLogOnInfos = New TableLogOnInfos
        Dim myTableLogonInfo As TableLogOnInfo = New TableLogOnInfo
        Dim myConnectionInfo As ConnectionInfo = New ConnectionInfo
        Dim myReportDocument As ReportDocument = New ReportDocument
        Dim myTables As Tables
        Dim myTable As Table

        ' Adds a backslash only when the reports path lacks one, so "C:\Reports" becomes
        ' "C:\Reports\GroupInformation.rpt".
        If Microsoft.VisualBasic.Right(Session("ReportsURL"), 1) <> "\" Then
            myReportDocument.Load(Session("ReportsURL") & "\" & "GroupInformation.rpt")

        Else
            myReportDocument.Load(Session("ReportsURL") & "GroupInformation.rpt")
        End If

        ' The session's report credentials are applied to each report table only for MSSQL. Other
        ' versions keep the logon stored in the report.
        If Session("Version") = "MSSQL" Then
            myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            myConnectionInfo.DatabaseName = Session("ReportDatabase")
            myConnectionInfo.ServerName = Session("ReportServerName")
            myConnectionInfo.UserID = Session("ReportDBLoginID")

            myTables = myReportDocument.Database.Tables()
            For Each myTable In myTables
                myTableLogonInfo = myTable.LogOnInfo
                '  set the connection information
                myTableLogonInfo.ConnectionInfo = myConnectionInfo
                ' apply the connection information to the table
                myTable.ApplyLogOnInfo(myTableLogonInfo)
            Next
        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False
        ' The GUID in "N" format (32 hex digits, no hyphens) gives each request its own file, so
        ' concurrent prints do not overwrite each other.
        Dim strPath As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

        Dim dopt As New DiskFileDestinationOptions
        dopt.DiskFileName = strPath
        With myReportDocument.ExportOptions
            .DestinationOptions = dopt
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        paramField.ParameterFieldName = "ReportGroupName"
        paramDVal.Value = GroupName.Text
        paramField.CurrentValues.Add(paramDVal)
        paramFields.Add(paramField)

        ' The typed group name reaches the report through its ReportGroupName parameter.
        myReportDocument.SetParameterValue("ReportGroupName", paramDVal)

        ' Export writes the PDF to strPath, and the document is released before the file is read
        ' back.
        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()

        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(strPath)
        ' Flush sends the file before it is deleted, and SuppressContent stops later page output
        ' from being added to the PDF.
        Response.Flush() : Response.SuppressContent = True
        System.IO.File.Delete(strPath)
        Response.End()

ErrorHandler:
        ' This label is also reached by falling through, so the Err.Number check limits the close
        ' and dispose to the error path.
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' Builds a filter from the name prefix and status, stores it in the session for BindData, and
    ''' rebinds the grid from its first page.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        Dim strSearchCriteria As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The name becomes a prefix match with quotes doubled, so ab'c gives GroupName Like
        ' 'ab''c%'.
        If Not IsNothing(GroupName.Text) And Trim(GroupName.Text) <> "" Then
            strSearchCriteria = "GroupName Like '" & Replace(GroupName.Text, "'", "''") & "%'"

        End If

        If Not IsNothing(GroupStatus.SelectedItem) Then
            If Trim(GroupStatus.SelectedItem.Text) <> "" Then
                ' The status clause gets a leading And only when a name clause already exists.
                If Len(strSearchCriteria) < 1 Then
                    strSearchCriteria = "GroupStatus = '" & Trim(Replace(GroupStatus.SelectedItem.Text, "'", "''")) & "'"
                Else
                    strSearchCriteria = strSearchCriteria & " And GroupStatus = '" & Trim(Replace(GroupStatus.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If Len(strSearchCriteria) = 0 Then
            ' With neither field set, "1=1" is still a valid condition and matches every group.
            strSearchCriteria = "1=1"
        End If

        Session.Remove("GroupSearchCriteria")
        Session.Add("GroupSearchCriteria", strSearchCriteria)

        ' Dropping the stored page index and highlighted group keeps them from the previous search
        ' from carrying over.
        Session.Remove("GroupsPageIndex")
        Session.Remove("HighlightedGroupID")

        DataGrid1.CurrentPageIndex = 0 'Set Datagrid so it starts with the first page

        BindData()
' On a trapped error the handler ends the sub silently, without rebinding.
ErrorHandler:

    End Sub


End Class
