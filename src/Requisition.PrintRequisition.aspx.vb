' Handles the requisition page's button and list events by validating or querying, storing state
' in Session keys and redirecting to related pages. Lookups build SQL filter text from control
' values with single quotes doubled and query through the late-bound "BizClass.NET" object's
' EAGet. The print handler loads a report file, applies database logon for MSSQL, exports a PDF to
' a temporary file and streams it to the browser. The business unit handler refills three
' dependent drop-downs from one shared filter. Most handlers arm On Error GoTo only when
' Session("Tracing") equals "False"; otherwise errors propagate.
Imports System.Data
Imports System.IO
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Collections.Generic

Partial Public Class Requisition
    Inherits System.Web.UI.Page

    '<Summary>
    'Clears Dirty Data from the processing tables
    '</Summary>
    '<Remarks></Remarks>
    '<Param></Param>
    '<Returns></Returns>
    '<Code Example>Call ClearDirtyData()</Code>
    Public Sub ClearDirtyData()
        ' With Tracing not "False" no handler is set and errors surface; otherwise any failure
        ' jumps to ErrorHandler and the sub ends quietly, and normal execution also falls through
        ' that label.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim bizObject As New bizClass()
        bizObject.ClearRequisitionDirtyData()
        bizObject = Nothing
ErrorHandler:
    End Sub

    Private Sub AssetLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  Check Permissions
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            ' The message becomes a client-side VBScript MsgBox, with its text looked up in
            ' Application under the language prefix joined to the English text; the sub exits
            ' before any asset query runs.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim Asset As Object
        Dim AssetID As Long
        Dim ds As DataSet
        Dim dr As DataRow

        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                Asset = CreateObject("BizClass.NET")
                ' Filters on the selected asset name, returns at most one row and sorts AssetID
                ' descending, so if several assets share a name the highest ID is used.
                ds = Asset.EAGet("Asset", "AssetID", "Asset = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'", 1, "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' If no asset matches, Rows(0) raises and, with error handling armed, control
                ' jumps to ErrorHandler without redirecting.
                dr = ds.Tables(0).Rows(0)
                If Not IsDBNull(dr("AssetID").ToString) Then AssetID = dr("AssetID").ToString
                ds.Dispose()
                Asset = Nothing
                'Assign the Asset ID and do a Lookup
                Session.Remove("RecordLockAssetID")
                ' Remove followed by Add replaces any earlier value, and both lock keys receive
                ' the same ID before Asset.aspx is opened.
                Session.Add("RecordLockAssetID", AssetID)
                Session.Remove("RecordLockAssetIDTryAndGetLock")
                Session.Add("RecordLockAssetIDTryAndGetLock", AssetID)
                ' Redirect ends the current response, so nothing after it in this branch runs.
                Response.Redirect("Asset.aspx")
            End If
        End If
ErrorHandler:
    End Sub

    Private Sub StateZipLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StateZipLookup.Click
        Dim ContactCriteria As String
        '  Save Dirty Data
        SaveDirtyData()
        ' Error handling is armed only after SaveDirtyData, so a failure inside that call is not
        ' routed to ErrorHandler here.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  State Criteria
        If Not IsNothing(State.SelectedItem) AndAlso State.SelectedItem.Text <> " " Then ContactCriteria = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"

        '  Zip Code Criteria 
        If Trim(Zip.Text) <> "" Then
            ' Zip is joined to any state filter with And; for example state value "TX" and zip
            ' "75001" give "StateProv = 'TX' And PCode = '75001'".
            If Len(ContactCriteria) > 0 Then
                ContactCriteria = ContactCriteria & " And PCode = '" & Replace(Zip.Text, "'", "''") & "'"
            Else
                ContactCriteria = "PCode = '" & Replace(Zip.Text, "'", "''") & "'"
            End If
        End If

        ' With neither state nor zip supplied, "1=1" is stored so the contact search matches every
        ' row.
        If Len(ContactCriteria) < 1 Then ContactCriteria = "1=1"
        Session.Remove("ContactSearchCriteria")
        Session.Add("ContactSearchCriteria", ContactCriteria)

        '  Clear Initial Load Criteria
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            ' Session.Add on an existing key overwrites it, so in LDAP mode the SQL criteria are
            ' replaced by a prefix filter; zip "12*" becomes "postalCode=12\2a*", keeping the
            ' typed asterisk literal and only the appended one as a wildcard.
            Session.Add("ContactSearchCriteria", "postalCode=" & EscapeLdapFilterValue(Zip.Text) & "*")
            Response.Redirect("LDAPContact.aspx")
        Else
            '  Redirect to Contact Screen
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' No On Error is used here; Try/Finally closes and disposes the report on every path,
    ''' including the early exit, while exceptions still reach the caller.
    ''' </summary>
    Private Sub PrintRequisition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintRequisition.Click

        '  Send Report Parameters
        Dim CrParameterFields As New ParameterFields
        Dim CrParameterField As New ParameterField
        Dim CrParameterDiscreteValue As New ParameterDiscreteValue

        '  Define Table Logon Information
        Dim Crtableloginfos As New TableLogOnInfos
        Dim Crtableloginfo As New TableLogOnInfo
        Dim ConnInfo As New ConnectionInfo

        '  Define report to be used
        Dim ReportFolder As String
        Dim rptDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try

        ' Ensures the folder path ends in a backslash so the file name can be appended directly.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportFolder = Session("ReportsURL") & "\"
        Else
            ReportFolder = Session("ReportsURL")
        End If

        ' Falls back to a subfolder of the page's physical directory named by Session("Version").
        If Not System.IO.File.Exists(ReportFolder & "IncidentSummary.rpt") Then
            ReportFolder = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        ' If neither location holds the file, a MsgBox script is shown instead of a report.
        If Not System.IO.File.Exists(ReportFolder & "IncidentSummary.rpt") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" The Report File could not be located. " & _
                               "Please check your Report Configuration, or contact your .Biz Administrator." & _
                               """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        rptDoc.Load(ReportFolder & "IncidentSummary.rpt")

        ' Only the MSSQL version overrides logon details; other versions keep the connection
        ' stored in the report file.
        If Session("Version") = "MSSQL" Then
            'Define Logon Info
            ConnInfo.Password = Session("ReportDBLoginIDPassword")
            ConnInfo.DatabaseName = Session("ReportDatabase")
            ConnInfo.ServerName = Session("ReportServerName")
            ConnInfo.UserID = Session("ReportDBLoginID")

            '  Pass Table Logon info to report
            For Each Crtable As CrystalDecisions.CrystalReports.Engine.Table In rptDoc.Database.Tables
                ' Every table in the report receives the same server, database and credentials
                ' from session.
                Crtableloginfo = Crtable.LogOnInfo
                Crtableloginfo.ConnectionInfo = ConnInfo
                Crtable.ApplyLogOnInfo(Crtableloginfo)
            Next
        End If
        ' Toolbar and group tree are hidden because the output is streamed as a PDF rather than
        ' browsed in the viewer.
        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        '  Set Parameters
        Dim TempFileToDelete As String = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

        ' The GUID in the file name ("N" format, 32 hex digits without hyphens) gives each request
        ' its own temporary file, so concurrent prints do not overwrite each other.
        Dim oDfDo As New DiskFileDestinationOptions
        oDfDo.DiskFileName = TempFileToDelete

        With rptDoc.ExportOptions
            .DestinationOptions = (oDfDo)
            .ExportDestinationType = ExportDestinationType.DiskFile
            .ExportFormatType = ExportFormatType.PortableDocFormat
        End With

        '  Assign Parameters
        CrParameterField.ParameterFieldName = "ReportIncidentID"
        ' The report's incident parameter is taken from the IncidentID text box as entered.
        CrParameterDiscreteValue.Value = IncidentID.Text
        CrParameterField.CurrentValues.Add(CrParameterDiscreteValue)
        CrParameterFields.Add(CrParameterField)

        ' SetParameterValue binds the value to the report by the parameter name
        ' "ReportIncidentID".
        rptDoc.SetParameterValue("ReportIncidentID", CrParameterDiscreteValue)
        ' Export writes the PDF to the DiskFileName set above.
        rptDoc.Export()

        ' Clearing content and headers first makes the response carry only the PDF bytes with the
        ' PDF content type.
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = "application/pdf"
        Response.WriteFile(TempFileToDelete)
        Response.Flush()
        Response.Close()
        ' The temporary file is deleted only after the response has been written and closed.
        System.IO.File.Delete(TempFileToDelete)
        Finally
            rptDoc.Close()
            rptDoc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Calls SaveDirtyData and then moves to the associations page; the redirect ends the response,
    ''' so ErrorHandler is reached only on error.
    ''' </summary>
    Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click
        '  Process the Code for Incident Associations Button
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  Save Dirty Data
        SaveDirtyData()

        '  Redirect to Requisition Associations
        Response.Redirect("RequisitionAssociations.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        '  Process the Code for Incident Console Button
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  Save Dirty Data
        SaveDirtyData()

        '  Redirect to Console
        Response.Redirect("RequisitionConsole.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Despite the button name, this handler opens RequisitionApprovals.aspx.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        '  Process the Code for Resolution Button
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  Save Dirty Data
        SaveDirtyData()
        '  Redirect to Requisition Approvals
        Response.Redirect("RequisitionApprovals.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Despite the button name, this handler opens RequisitionPurchaseOrders.aspx.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        '  Process the Code for Impacted Areas Button
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '  Save Dirty Data
        SaveDirtyData()

        '  Redirect to Requisition Purchase Orders
        Response.Redirect("RequisitionPurchaseOrders.aspx")
ErrorHandler:
    End Sub

    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '  Check for Session Timeout
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim ds As DataSet
        Dim dr As DataRow
        Dim cnt As Object = 0
        Dim BizObject As Object
        Dim sCriteria As String
        Dim SelectedBUnit As String = BusinessUnit.SelectedItem.Text
        Dim SelectedCompany As String = CompanyDropDownList.SelectedItem.Text

        '  Load Site Drop Down
        SiteDropDownList.Items.Clear()
        ' Each list is cleared and given a single-space placeholder at index 0, so data rows start
        ' at index 1 and cnt holds the index of the item just added.
        SiteDropDownList.Items.Add(" ")
        SiteDropDownList.Items(0).Text = " "

        '  Load Organization Drop Down
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "

        '  Load Department Drop Down
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "

        ' A blank company selects rows with no company, meaning CompanyID 0 or null.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            sCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            ' Quotes are doubled inside the literal, so a company "O'Neil" yields "CompanyName =
            ' 'O''Neil'".
            sCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            sCriteria = sCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        '  Load Site Drop Down
        cnt = 0
        BizObject = CreateObject("BizClass.NET")
        ' The same sCriteria is applied to the Site, Organization and Department tables, returning
        ' up to 9999 rows sorted by name.
        ds = BizObject.EAGet("Site", "SiteName", sCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each dr In ds.Tables(0).Rows
            ' Rows with a null name are skipped without incrementing cnt, which keeps cnt equal to
            ' the new item's index.
            If Not IsDBNull(dr("SiteName")) Then
                cnt = cnt + 1
                SiteDropDownList.Items.Add(dr("SiteName").ToString)
                SiteDropDownList.Items(cnt).Text = dr("SiteName").ToString
            End If
        Next
        ds.Dispose()
        BizObject = Nothing

        '  Load Organization Drop Down
        cnt = 0
        BizObject = CreateObject("BizClass.NET")
        ds = BizObject.EAGet("Organization", "OrganizationID, OrganizationName", sCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("OrganizationName")) Then
                cnt = cnt + 1
                Organization.Items.Add(dr("OrganizationName").ToString)
                Organization.Items(cnt).Text = dr("OrganizationName").ToString
                ' Organization and Department items carry the ID as Value and the name as Text,
                ' while Site items keep the name as both.
                Organization.Items(cnt).Value = dr("OrganizationID").ToString
            End If
        Next
        ds.Dispose()
        BizObject = Nothing

        '  Load Department Drop Down
        cnt = 0
        BizObject = CreateObject("BizClass.NET")
        ds = BizObject.EAGet("Department", "DepartmentID, DepartmentName", sCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each dr In ds.Tables(0).Rows
            If Not IsDBNull(dr("DepartmentName")) Then
                cnt = cnt + 1
                Department.Items.Add(dr("DepartmentName").ToString)
                Department.Items(cnt).Text = dr("DepartmentName").ToString
                Department.Items(cnt).Value = dr("DepartmentID").ToString
            End If
        Next
        ds.Dispose()
        BizObject = Nothing

        '  Set Focus to the next control
        SetFocus(SiteDropDownList)

' Refill and focus happen only when every query succeeds; an error leaves the lists partly filled.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Escapes the LDAP filter characters backslash, asterisk, parentheses and NUL as a backslash
    ''' plus two hex digits, so "a*b" becomes "a\2ab"; Nothing returns an empty string.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        If value Is Nothing Then Return ""
        ' Characters are handled one at a time and written straight to the builder, so the
        ' backslashes added by escaping are never escaped again.
        For Each c As Char In value
            Select Case c
                Case "\"c : sb.Append("\5c")
                Case "*"c : sb.Append("\2a")
                Case "("c : sb.Append("\28")
                Case ")"c : sb.Append("\29")
                Case ChrW(0) : sb.Append("\00")
                Case Else : sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
