' Checks the report chosen on the selection page and passes its filter values to the preview page
' through session state. The click handler looks up the chosen report by name and module through a
' late-bound business object and reads its ReportParameters text. It refuses to continue while any
' parameter named in that text is left blank on the form. Once every check passes, it releases the
' lookup objects, writes each report setting and filter into its own session key, and redirects to
' ReportPreview.aspx. The session keys are the only channel between the two pages, so renaming a
' key here changes what reaches the preview.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Web
Imports System.Data.OleDb
Partial Public Class ReportSelection
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' The handler ends in one of three ways: a message box script written into the page, an early
    ''' exit after a failed check, or a redirect to the preview page.
    ''' </summary>
    Private Sub AgentReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentReport.Click
        ' Errors are trapped only when the session flag holds the string "False". Any other value
        ' lets a runtime error propagate, so the real failure stays visible while tracing.
        If Session("Tracing") = "False" Then On Error GoTo generalerror
        ' The report list uses a single-space entry as its empty choice, so that text counts as no
        ' selection, just like a missing item. Response.Write emits the script ahead of the page
        ' markup.
        If IsNothing(ReportList.SelectedItem) OrElse ReportList.SelectedItem.Text = " " Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a Report to Preview."")</script>")
            Exit Sub
        End If

        ' Declared before the lookup so the handler at the end can test and close it, wherever a
        ' failure occurs.
        Dim rsReportDetails As New ADODB.Recordset
        ' Left untyped so that every call on the business object below is bound late, at run time.
        Dim objReportDetails
        ' Because the object is created by ProgID and bound late, a misspelt member or wrong
        ' argument count fails only when that line runs.
        objReportDetails = CreateObject("EasyAccess.biz")
        ' Fetches all columns of the Report rows that match the selected report name and module.
        ' Each single quote is doubled before it goes inside the SQL string literal, so a name
        ' like O'Neil becomes O''Neil and stays one literal. The session login type, login ID and
        ' session ID travel with the query.
        rsReportDetails = objReportDetails.EAGet("Report", "*", "ReportName = '" & Replace(ReportList.SelectedItem.Text, "'", "''") & "' And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 1, "ReportName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' On a freshly opened recordset, EOF being true means no row matched. The message goes
        ' into the ErrorMessage control instead of Response.Write, so it renders where that
        ' control sits in the page.
        If rsReportDetails.EOF Then
            rsReportDetails.Close()
            objReportDetails = Nothing
            ' The session's MsgBoxTitle value becomes the title argument of the generated message
            ' box call.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Report could not be found. Please contact your .Biz Administrator. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' A null ReportParameters means the report needs no inputs, so every check below is
            ' skipped. Otherwise each check is a plain substring test on that text, run in the
            ' order written. The first blank field found sets its message, closes the recordset
            ' and exits, so the user sees only one missing field per click.
            If Not IsDBNull(rsReportDetails.Fields("ReportParameters").Value) Then
                'if the Report Start Date is set to be a parameter and it is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportStartDate") > 0 Then
                    ' The dates come from text boxes, so Text is read directly. Whitespace-only
                    ' input counts as blank because of Trim.
                    If Trim(ReportStartDate.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Start Date.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report End Date is set to be a parameter and it is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportEndDate") > 0 Then
                    If Trim(ReportEndDate.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report End Date.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Asset  must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportAssetID") > 0 Then
                    ' Drop-down lists are read through SelectedItem.Text. A blank list entry trims
                    ' to an empty string and fails the check.
                    If Trim(ReportAssetID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Asset ID. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Component  must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportComponent") > 0 Then
                    If Trim(ReportComponentID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Component ID. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Contact  must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportContactID") > 0 Then
                    If Trim(ReportContactID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report ContactID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Company  must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportCompanyID") > 0 Then
                    If Trim(ReportCompanyID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Company ID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Agent  must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportAgentID") > 0 Then
                    If Trim(ReportAgentID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Agent ID. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Group must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportGroupID") > 0 Then
                    If Trim(ReportGroupID.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the Report Group ID."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Priority must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportPriority") > 0 Then
                    If Trim(ReportPriority.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Pleaes enter the Report Priority.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Status must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportStatus") > 0 Then
                    If Trim(ReportStatus.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Status.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Tier1 must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportTier1") > 0 Then
                    If Trim(ReportTier1.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Tier 1.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report ProblemID must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportProblemID") > 0 Then
                    ' ProblemID, KnownErrorID, ChangeID and TaskID are free-text boxes rather than
                    ' lists, so their Text is checked directly.
                    If Trim(ReportProblemID.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report ProblemID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report KnownErrorID must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportKnownErrorID") > 0 Then
                    If Trim(ReportKnownErrorID.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report KnownErrorID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report ChangeID must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportChangeID") > 0 Then
                    If Trim(ReportChangeID.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report ChangeID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report TaskID must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportTaskID") > 0 Then
                    If Trim(ReportTaskID.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report taskID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Project Name must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportProjectName") > 0 Then
                    ' Project Name and Project Item are checked independently, so a report can
                    ' require either one without the other.
                    If Trim(ReportProjectName.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Project Name.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Project Item (the task performed on that Project) must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportProjectItem") > 0 Then
                    If Trim(ReportProjectItem.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Project Item.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Implementor Group must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportImplementorGroup") > 0 Then
                    If Trim(ReportImplementorGroup.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Implementor Group.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Implementor must be entered and is blank, display error message 
                If InStr(Replace(rsReportDetails.Fields("ReportParameters").Value, "ReportImplementorGroup", ""), "ReportImplementor") > 0 Then
                    If Trim(ReportImplementor.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Implementor.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Asset Location must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportAssetLocation") > 0 Then
                    If Trim(Location.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Location.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
                'if the Report Project Owner must be entered and is blank, display error message 
                If InStr(rsReportDetails.Fields("ReportParameters").Value, "ReportProjectOwner") > 0 Then
                    If Trim(ReportProjectOwner.SelectedItem.Text) = "" Then
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Report Project Owner.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        rsReportDetails.Close()
                        objReportDetails = Nothing
                        Exit Sub
                    End If
                End If
            End If
            ' Reached only when every required field is filled. The lookup objects are released
            ' here because the handler leaves through the redirect below.
            rsReportDetails.Close()
            objReportDetails = Nothing

            ' The selection was already confirmed at the top, so this guard passes. It stores the
            ' chosen report name for the preview.
            If Not IsNothing(ReportList.SelectedItem) AndAlso Not ReportList.SelectedItem.Text = " " Then
                ' Each key is removed before it is added, so a value from an earlier run does not
                ' linger next to the new one.
                Session.Remove("ReportName")
                Session.Add("ReportName", ReportList.SelectedItem.Text)
            End If
            ' The module name is replaced only when a real entry is selected. If the placeholder
            ' or nothing is selected, the earlier ReportModule key is left in place.
            If Not IsNothing(EAModule.SelectedItem) AndAlso Not EAModule.SelectedItem.Text = " " Then
                Session.Remove("ReportModule")
                Session.Add("ReportModule", EAModule.SelectedItem.Text)
            End If
            ' A date that doesn't parse, including a blank one when the report doesn't require it,
            ' is replaced. The start becomes one year before the current moment and the end one
            ' year after, giving a two-year window around now. The Date value is converted to text
            ' using the current culture.
            If IsDate(ReportStartDate.Text) = False Then ReportStartDate.Text = DateAdd(DateInterval.Year, -1, Now)
            If IsDate(ReportEndDate.Text) = False Then ReportEndDate.Text = DateAdd(DateInterval.Year, 1, Now)
            ' Both dates are always stored, so the date keys exist even for reports that take no
            ' date parameters.
            Session.Remove("ReportStartDate")
            Session.Add("ReportStartDate", ReportStartDate.Text)
            Session.Remove("ReportEndDate")
            Session.Add("ReportEndDate", ReportEndDate.Text)
            ' For list filters the key is removed first and added back only for a non-blank
            ' selection, so an absent key means no value was chosen for that field.
            Session.Remove("ReportAssetID")
            If Not IsNothing(ReportAssetID.SelectedItem) Then
                If Not Trim(ReportAssetID.SelectedItem.Text) = "" Then
                    Session.Add("ReportAssetID", ReportAssetID.SelectedItem.Text)
                End If
            End If
            ' The ReportComponentID list is stored under the key ReportComponent, which matches
            ' the parameter name rather than the control name.
            Session.Remove("ReportComponent")
            If Not IsNothing(ReportComponentID.SelectedItem) Then
                If Not Trim(ReportComponentID.SelectedItem.Text) = "" Then
                    Session.Add("ReportComponent", ReportComponentID.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportContactID")
            If Not IsNothing(ReportContactID.SelectedItem) Then
                If Not Trim(ReportContactID.SelectedItem.Text) = "" Then
                    Session.Add("ReportContactID", ReportContactID.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportCompanyID")
            If Not IsNothing(ReportCompanyID.SelectedItem) Then
                If Not Trim(ReportCompanyID.SelectedItem.Text) = "" Then
                    Session.Add("ReportCompanyID", ReportCompanyID.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportAgentID")
            If Not IsNothing(ReportAgentID.SelectedItem) Then
                If Not Trim(ReportAgentID.SelectedItem.Text) = "" Then
                    Session.Add("ReportAgentID", ReportAgentID.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportGroupID")
            If Not IsNothing(ReportGroupID.SelectedItem) Then
                If Not Trim(ReportGroupID.SelectedItem.Text) = "" Then
                    Session.Add("ReportGroupID", ReportGroupID.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportPriority")
            If Not IsNothing(ReportPriority.SelectedItem) Then
                If Not Trim(ReportPriority.SelectedItem.Text) = "" Then
                    Session.Add("ReportPriority", ReportPriority.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportStatus")
            If Not IsNothing(ReportStatus.SelectedItem) Then
                If Not Trim(ReportStatus.SelectedItem.Text) = "" Then
                    Session.Add("ReportStatus", ReportStatus.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportTier1")
            If Not IsNothing(ReportTier1.SelectedItem) Then
                If Not Trim(ReportTier1.SelectedItem.Text) = "" Then
                    Session.Add("ReportTier1", ReportTier1.SelectedItem.Text)
                End If
            End If
            ' Tiers 2 to 4 behave differently: a blank selection stores an empty string instead of
            ' leaving the key absent. The key is absent only when the list has no selected item at
            ' all. None of these three tiers is checked against ReportParameters above.
            Session.Remove("ReportTier2")
            If Not IsNothing(ReportTier2.SelectedItem) Then
                If Not Trim(ReportTier2.SelectedItem.Text) = "" Then
                    Session.Add("ReportTier2", ReportTier2.SelectedItem.Text)
                Else
                    Session.Add("ReportTier2", "")
                End If
            End If
            Session.Remove("ReportTier3")
            If Not IsNothing(ReportTier3.SelectedItem) Then
                If Not Trim(ReportTier3.SelectedItem.Text) = "" Then
                    Session.Add("ReportTier3", ReportTier3.SelectedItem.Text)
                Else
                    Session.Add("ReportTier3", "")
                End If
            End If
            Session.Remove("ReportTier4")
            If Not IsNothing(ReportTier4.SelectedItem) Then
                If Not Trim(ReportTier4.SelectedItem.Text) = "" Then
                    Session.Add("ReportTier4", ReportTier4.SelectedItem.Text)
                Else
                    Session.Add("ReportTier4", "")
                End If
            End If
            Session.Remove("ReportProjectName")
            If Not IsNothing(ReportProjectName.SelectedItem) Then
                If Not Trim(ReportProjectName.SelectedItem.Text) = "" Then
                    Session.Add("ReportProjectName", ReportProjectName.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportProjectItem")
            If Not IsNothing(ReportProjectItem.SelectedItem) Then
                If Not Trim(ReportProjectItem.SelectedItem.Text) = "" Then
                    Session.Add("ReportProjectItem", ReportProjectItem.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportImplementorGroup")
            If Not IsNothing(ReportImplementorGroup.SelectedItem) Then
                If Not Trim(ReportImplementorGroup.SelectedItem.Text) = "" Then
                    Session.Add("ReportImplementorGroup", ReportImplementorGroup.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportImplementor")
            If Not IsNothing(ReportImplementor.SelectedItem) Then
                If Not Trim(ReportImplementor.SelectedItem.Text) = "" Then
                    Session.Add("ReportImplementor", ReportImplementor.SelectedItem.Text)
                End If
            End If
            ' The key follows the parameter name, while the value comes from the Location list.
            Session.Remove("ReportAssetLocation")
            If Not IsNothing(Location.SelectedItem) Then
                If Not Trim(Location.SelectedItem.Text) = "" Then
                    Session.Add("ReportAssetLocation", Location.SelectedItem.Text)
                End If
            End If
            Session.Remove("ReportProjectOwner")
            If Not IsNothing(ReportProjectOwner.SelectedItem) Then
                If Not Trim(ReportProjectOwner.SelectedItem.Text) = "" Then
                    Session.Add("ReportProjectOwner", ReportProjectOwner.SelectedItem.Text)
                End If
            End If
            ' Text-box IDs are stored as typed, without trimming, and only when they hold
            ' something other than whitespace.
            Session.Remove("ReportChangeID")
            If Not Trim(ReportChangeID.Text) = "" Then Session.Add("ReportChangeID", ReportChangeID.Text)
            Session.Remove("ReportTaskID")
            If Not Trim(ReportTaskID.Text) = "" Then Session.Add("ReportTaskID", ReportTaskID.Text)
            Session.Remove("ReportProblemID")
            If Not Trim(ReportProblemID.Text) = "" Then Session.Add("ReportProblemID", ReportProblemID.Text)
            Session.Remove("ReportKnownErrorID")
            If Not Trim(ReportKnownErrorID.Text) = "" Then Session.Add("ReportKnownErrorID", ReportKnownErrorID.Text)
            ' Sends the browser to the preview page, which receives the chosen report and its
            ' filters only through the session keys written above.
            Response.Redirect("ReportPreview.aspx")
        End If
    ' Target of the error trap set at the start; reaching it releases the report lookup objects and ends the handler.
    generalerror:
        ' This point can be reached with the recordset already closed, so the adStateOpen bit is
        ' tested before Close is called.
        If Not rsReportDetails Is Nothing AndAlso (rsReportDetails.State And ObjectStateEnum.adStateOpen) <> 0 Then rsReportDetails.Close()
        ' Drops the business object reference on this path, as every early exit above does.
        objReportDetails = Nothing
    End Sub

End Class
