' Handles the navigation links and the print command of the service request page. Navigation
' handlers either set a one-shot flag in session state or copy the current form into session
' through SaveDirtyData, and then redirect to the related page. CheckPermissions sends a
' permission query to a late-bound EasyAccess.bizPermission object, after mapping LDAP logins to a
' shared identity. PrintIncident_Click picks a Crystal Reports template by the record's request
' type and points it at the report database. It then exports the report to a temporary PDF,
' streams that file as the response and deletes it.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Resets the OpenIncidentRedirect session entry to the string "True" before going to the
    ''' search page. Removing the key first leaves a single entry under it.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Bug 439 add open incidents
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        ' Response.Redirect ends the current response, so statements placed after it would not
        ' run.
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern as the open-incidents link, but the search page is reached with
    ''' Priority1Redirect set to "True".
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub

    'Enhancement 268 Requisitions.
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' The same Force Common Request permission is checked for the Incident, Change and
        ' Requisition modules, and a True for any one of them sends the agent to the request-type
        ' chooser. Each apostrophe in the login ID is doubled first. VB's Or does not
        ' short-circuit, so all three calls are made even when the first returns True.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Incident") = True Or _
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Change") = True Or _
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Force Common Request", "Requisition") = True Then
            Response.Redirect("SelectServiceRequest.aspx")
        Else
            ' Without that permission the agent goes straight to a new request on this page, with
            ' StartNewIncident set to "True".
            Session.Remove("StartNewIncident") 'Bug 619
            Session.Add("StartNewIncident", "True") 'Bug 619
            Response.Redirect("ServiceRequest.aspx")
        End If
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Goes back to whatever console page URL was stored in session under ConsolePage.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        ' Copies the form's current values into session before leaving, so they are kept across
        ' the redirect to the worklog page.
        SaveDirtyData()
        Response.Redirect("ServiceRequestWorklog.aspx")
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        ' Same as the worklog link: unsaved form values go to session before the attachments page
        ' opens.
        SaveDirtyData()
        Response.Redirect("ServiceRequestAttachments.aspx")
    End Sub

    ''' <summary>
    ''' Returns the business object's answer for the given agent, permission name and module. Errors
    ''' are trapped only when Tracing is "False". In that case a failure before the result is
    ''' assigned leaves the Boolean default, so the function returns False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Bug 1889 make sure we trace.
        If Session("Tracing") = "False" Then
            On Error GoTo HandleErr
        End If

        ' LDAP logins are checked under a fixed identity, LDAP-Agent or LDAP-Contact, instead of
        ' the supplied ID, so every LDAP user of one type gets the same answer.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objBiz As Object
        ' Late binding through CreateObject means the CheckPermissions call on it is resolved only
        ' at run time.
        objBiz = CreateObject("EasyAccess.bizPermission")
        CheckPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule)
        objBiz = Nothing

' Reached both by falling through after a normal call and by a trapped error; either way the
' function simply exits.
HandleErr:
        ''Return to call form
        Exit Function
    End Function

    ''' <summary>
    ''' Produces a PDF of the current record. Only one branch can run, because the request type
    ''' matches at most one of "Incident Request" or "Change Request"; any other type leaves the
    ''' response untouched.
    ''' </summary>
    Private Sub PrintIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintIncident.Click
        Dim myReportDocument As ReportDocument

        If Session("Tracing") = "False" Then
            On Error GoTo HandleErr
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            Dim myReportFields As New ParameterFields
            Dim myReportParam As New ParameterField
            Dim myReportValues As New ParameterDiscreteValue
            Dim myTableLogOnInfos As New TableLogOnInfos
            Dim myTableLogOnInfo As New TableLogOnInfo
            Dim myConnectionInfo As New ConnectionInfo
            myReportDocument = New ReportDocument
            Dim myPath As String


            ' Ensures the configured report folder ends in a backslash, e.g. "C:\Reports" becomes
            ' "C:\Reports\", so the file name can be appended directly.
            If Right(Session("ReportsURL"), 1) <> "\" Then
                myPath = Session("ReportsURL") & "\"
            Else
                myPath = Session("ReportsURL")
            End If

            ' Falls back to a folder named after the Version setting under the page's own
            ' directory, e.g. "...\MSSQL\", when the configured folder lacks the template.
            If Not System.IO.File.Exists(myPath & "ServiceRequestSummary.rpt") Then
                myPath = Server.MapPath(".") & "\" & Session("Version") & "\"
            End If

            If Not System.IO.File.Exists(myPath & "ServiceRequestSummary.rpt") Then
                ' When neither folder has the template, a VBScript MsgBox is written into
                ' ErrorMessage and the handler stops. The text is looked up in application state
                ' under a key made of the session language plus the English message.
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
                Exit Sub
            End If
            myReportDocument.Load(myPath & "ServiceRequestSummary.rpt")

            ' For MSSQL every table in the report gets the session's report server, database and
            ' credentials. For other versions the logon saved in the template is used unchanged.
            If Session("Version") = "MSSQL" Then
                myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
                myConnectionInfo.DatabaseName = Session("ReportDatabase")
                myConnectionInfo.ServerName = Session("ReportServerName")
                myConnectionInfo.UserID = Session("ReportDBLoginID")
                For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myReportDocument.Database.Tables
                    myTableLogOnInfo = myTable.LogOnInfo
                    myTableLogOnInfo.ConnectionInfo = myConnectionInfo
                    myTable.ApplyLogOnInfo(myTableLogOnInfo)
                Next
            End If

            ' Hides the viewer's group tree and toolbar.
            CrystalReportViewer1.DisplayGroupTree = False
            CrystalReportViewer1.DisplayToolbar = False

            'Enhancement 345 App Global I18N
            'Add Crystal Export. 
            Dim ExportFileName As String
            ' The PDF is written to the process Temp folder first and then streamed. The path is
            ' new on every call.
            ExportFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

            ' The export target is the temp file built above. The settings are applied to the
            ' document's own ExportOptions object, so Export() picks them up.
            Dim DestOptions As New DiskFileDestinationOptions
            DestOptions.DiskFileName = ExportFileName

            Dim ExpOptions As ExportOptions
            ExpOptions = myReportDocument.ExportOptions

            With ExpOptions
                .DestinationOptions = DestOptions
                .ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                .ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
            End With

            ' The report receives the record number from the IncidentID text box as its
            ' ReportIncidentID parameter.
            myReportParam.ParameterFieldName = "ReportIncidentID"
            myReportValues.Value = IncidentID.Text
            myReportParam.CurrentValues.Add(myReportValues)
            myReportFields.Add(myReportParam)
            myReportDocument.SetParameterValue("ReportIncidentID", myReportValues)
            ' Export runs the report with that parameter and writes the PDF. The document is then
            ' closed and disposed before the file is streamed.
            myReportDocument.Export()
            myReportDocument.Close()
            myReportDocument.Dispose()

            ' Clears any page output and headers so the response carries only the PDF bytes with
            ' the application/pdf type. The temp file is deleted after the response is closed.
            Response.ClearContent()
            Response.ClearHeaders()
            Response.ContentType = "application/pdf"
            Response.WriteFile(ExportFileName)
            Response.Flush()
            Response.Close()

            'Clean up the temp file
            File.Delete(ExportFileName)
        End If

        ' Mirrors the incident branch but uses the change summary template and its ReportChangeID
        ' parameter.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            Dim myReportFields As New ParameterFields
            Dim myReportParam As New ParameterField
            Dim myReportValues As New ParameterDiscreteValue
            Dim myTableLogOnInfos As New TableLogOnInfos
            Dim myTableLogOnInfo As New TableLogOnInfo
            Dim myConnectionInfo As New ConnectionInfo
            myReportDocument = New ReportDocument
            Dim myPath As String

            If Right(Session("ReportsURL"), 1) <> "\" Then
                myPath = Session("ReportsURL") & "\"
            Else
                myPath = Session("ReportsURL")
            End If
            If Not System.IO.File.Exists(myPath & "ServiceRequestChangeSummary.rpt") Then
                myPath = Server.MapPath(".") & "\" & Session("Version") & "\"
            End If

            If Not System.IO.File.Exists(myPath & "ServiceRequestChangeSummary.rpt") Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
                Exit Sub
            End If
            myReportDocument.Load(myPath & "ServiceRequestChangeSummary.rpt")

            If Session("Version") = "MSSQL" Then
                myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
                myConnectionInfo.DatabaseName = Session("ReportDatabase")
                myConnectionInfo.ServerName = Session("ReportServerName")
                myConnectionInfo.UserID = Session("ReportDBLoginID")
                For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myReportDocument.Database.Tables
                    myTableLogOnInfo = myTable.LogOnInfo
                    myTableLogOnInfo.ConnectionInfo = myConnectionInfo
                    myTable.ApplyLogOnInfo(myTableLogOnInfo)
                Next
            End If

            CrystalReportViewer1.DisplayGroupTree = False
            CrystalReportViewer1.DisplayToolbar = False

            'Enhancement 345 App Global I18N
            'Add Crystal Export. 
            Dim ExportFileName As String
            ' Same scheme as the incident branch: a 32-digit GUID without hyphens keeps concurrent
            ' exports from sharing a file.
            ExportFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

            Dim DestOptions As New DiskFileDestinationOptions
            DestOptions.DiskFileName = ExportFileName

            Dim ExpOptions As ExportOptions
            ExpOptions = myReportDocument.ExportOptions

            With ExpOptions
                .DestinationOptions = DestOptions
                .ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                .ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
            End With

            myReportParam.ParameterFieldName = "ReportChangeID"
            ' The change report also takes its ID from the IncidentID text box.
            myReportValues.Value = IncidentID.Text
            myReportParam.CurrentValues.Add(myReportValues)
            myReportFields.Add(myReportParam)
            myReportDocument.SetParameterValue("ReportChangeID", myReportValues)
            myReportDocument.Export()
            myReportDocument.Close()
            myReportDocument.Dispose()

            ' This branch ends the response differently. Output is buffered, flushed, and further
            ' content suppressed, and the temp file is deleted before Response.End, which stops
            ' execution of the page.
            Response.Clear()
            Response.Buffer = True
            Response.ContentType = "application/pdf"
            Response.WriteFile(ExportFileName)
            Response.Flush() : Response.SuppressContent = True
            'Clean up the temp file
            File.Delete(ExportFileName)
            Response.End()

        End If

' Reached on a trapped error and also by normal fall-through. Err.Number is 0 on the normal path,
' so cleanup runs only after an error.
HandleErr:
        ' In a single-line If both colon-separated calls belong to the Then part. They release the
        ' report only when an error occurred after the document was created.
        If Err.Number <> 0 AndAlso Not myReportDocument Is Nothing Then myReportDocument.Close() : myReportDocument.Dispose()
        ''Return to call form
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies each field of the request form into a session key prefixed "Incident". Fields that
    ''' are Nothing are skipped. The unconditional On Error means the first failing field ends the
    ''' copy silently, and the fields after it are not saved.
    ''' </summary>
    Public Sub SaveDirtyData()
        On Error GoTo HandleErr
        ' A list with no selection has a Nothing SelectedItem, so that field is skipped and the
        ' later fields are still saved.
        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("IncidentContactID")
            Session.Add("IncidentContactID", ContactID.SelectedItem.Text)
        End If
        ' Text boxes are checked with IsNothing on their Text, and an empty string is still
        ' stored.
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("IncidentFirstName")
            Session.Add("IncidentFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("IncidentLastName")
            Session.Add("IncidentLastName", LastName.Text)
        End If

        If Not IsNothing(Phone.Text) Then
            Session.Remove("IncidentPhone")
            Session.Add("IncidentPhone", Phone.Text)
        End If
        If Not IsNothing(EMail.Text) Then
            Session.Remove("IncidentEMail")
            Session.Add("IncidentEMail", EMail.Text)
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("IncidentCompany")
            Session.Add("IncidentCompany", CompanyDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("IncidentAddress")
            Session.Add("IncidentAddress", Address.Text)
        End If

        If Not IsNothing(City.Text) Then
            Session.Remove("IncidentCity")
            Session.Add("IncidentCity", City.Text)
        End If
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("IncidentState")
            Session.Add("IncidentState", State.SelectedItem.Text)
        End If

        If Not IsNothing(Zip.Text) Then
            Session.Remove("IncidentZip")
            Session.Add("IncidentZip", Zip.Text)
        End If

        If Not IsNothing(Summary.Text) Then
            Session.Remove("IncidentSummary")
            Session.Add("IncidentSummary", Summary.Text)
        End If


        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("IncidentPriority")
            ' Priority is the only list stored by its Value; every other list stores the selected
            ' item's Text.
            Session.Add("IncidentPriority", Priority.SelectedItem.Value)
        End If

        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("IncidentStatus")
            Session.Add("IncidentStatus", Status.SelectedItem.Text)
        End If

        If Not IsNothing(StartDate.Text) Then
            Session.Remove("IncidentStartdate")
            Session.Add("IncidentStartdate", StartDate.Text)
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("IncidentSLA")
            Session.Add("IncidentSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("IncidentProduct")
            Session.Add("IncidentProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("IncidentVersion")
            Session.Add("IncidentVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("IncidentPlatform")
            Session.Add("IncidentPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("IncidentDatabase")
            Session.Add("IncidentDatabase", Database.SelectedItem.Text)
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("IncidentAssignedToGroup")
            Session.Add("IncidentAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("IncidentAssignedTo")
            Session.Add("IncidentAssignedTo", AssignedTo.SelectedItem.Text)
        End If

        If Not IsNothing(ResolutionDate.Text) Then
            Session.Remove("IncidentResolutiondate")
            Session.Add("IncidentResolutiondate", ResolutionDate.Text)
        End If

        If Not IsNothing(CauseType.SelectedItem) Then
            Session.Remove("IncidentCauseType")
            Session.Add("IncidentCauseType", CauseType.SelectedItem.Text)
        End If
        If Not IsNothing(Resolution.Text) Then
            Session.Remove("IncidentResolution")
            Session.Add("IncidentResolution", Resolution.Text)
        End If

' Both normal completion and a trapped error end here without reporting anything.
HandleErr:
        ''Return to call form
        Exit Sub

    End Sub


End Class
