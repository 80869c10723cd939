Imports System.Resources.ResourceManager
Imports System.Resources
Imports System.Data.SqlClient
Partial Public Class IncidentAttributes
    Inherits System.Web.UI.Page
    '------------------------------------------------------------------
    'This sub must be manually changed to "Private Sub..."
    '------------------------------------------------------------------
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        ' Errors are routed to ErrorHandler only when Tracing is "False"; otherwise they propagate
        ' to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objBizClass As Object
        Dim datasetRecords As DataSet
        Dim lResponseID As Long
        Dim blnReturnValue As Boolean
        Dim strLoginID As String
        Dim strWhereClause As String
        Dim lDBID As Long
        Dim tmpTimeNow As String
        Dim oSubmitter As Object
        'Validate that an attribute was selected
        If Trim(AttributesList.SelectedItem.Text) = "" And Trim(Attribute.Text) = "" Then
            ' The check passes when either the predefined list has a non-blank selection or the
            ' Attribute box has text. Only the Attribute box is written to the record.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Save any unsaved data in the appropriate arrays
        SaveDirtyData()

        'This attribute has not been saved previously. A response table record does not 
        'exist for this attribute.Hence create a response record, and save dirty data.
        Dim arrFieldList(255) As Object

        'Add the predefined attribute (either textbox or dropdown box)
        If Trim(Attribute.Text).Length Then
            ' A Length of 0 counts as False, so empty text produces an empty string. Single quotes
            ' are doubled, so O'Brien is stored as 'O''Brien'.
            arrFieldList(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            arrFieldList(0) = "Attribute = ''"
        End If
        'Add the attribute textbox value
        If Trim(AttributeValueTextBox.Text).Length Then
            arrFieldList(1) = "AttributeValue = '" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "'"
        Else
            arrFieldList(1) = "AttributeValue = ''"
        End If

        'Add the response record
        arrFieldList(2) = "EAModule = 'Incident'"
        ' Slots 0 to 4 are shared by create and update. Slots 5 to 8 are filled only on the create
        ' path, so an update sends none of the date or submitter fields in the array.
        arrFieldList(3) = "EAModuleID = " & Session("RecordlockIncidentID")
        arrFieldList(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Add the new response record, and consequently
        'save all unsaved data for this incident.
        If DBID.Text = "" Then
            ' Validate the Attribute (name) has never been used before
            objBizClass = CreateObject("BizClass.NET")
            ' New records must have a name that is unique within this incident. The update path
            ' skips this check.
            datasetRecords = objBizClass.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' and EAModule = 'Incident' and EAModuleID = " & Session("RecordlockIncidentID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If datasetRecords.Tables(0).Rows.Count > 0 Then
                'Display an error message, if the attribute already exists.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Attribute already exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                datasetRecords.Dispose()
            End If
            objBizClass = Nothing

            If DBID.Text = "" Then
                If Trim(Date.Now).Length <> 0 And IsDate(Date.Now) Then
                    tmpTimeNow = ""
                    Dim dtNow As Date = Date.Now
                    ' The create timestamp is built from unpadded parts, just as the audit dates
                    ' are.
                    tmpTimeNow = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    arrFieldList(5) = "CreateDate = '" & Trim(tmpTimeNow) & "'"
                Else
                    arrFieldList(5) = "CreateDate = NULL"
                End If
            End If


            If Trim(Date.Now).Length <> 0 And IsDate(Date.Now) Then
                tmpTimeNow = ""
                Dim dtNow As Date = Date.Now
                tmpTimeNow = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                arrFieldList(6) = "LastModifiedDate = '" & Trim(tmpTimeNow) & "'"
            Else
                arrFieldList(6) = "LastModifiedDate = NULL"
            End If

            If DBID.Text = "" Then
                ' The submitter is recorded only when a record is created; LastModifiedBy is set
                ' on the same create path.
                If Trim(Session("LoginID")).Length() Then
                    oSubmitter = Trim(Session("LoginID"))
                    arrFieldList(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
            End If

            If Trim(Session("LoginID")).Length() Then
                arrFieldList(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            objBizClass = CreateObject("BizClass.NET")
            ' EASave returns the new AttributeID. The ID is written back to DBID before the
            ' notification check, which reads it from there.
            lResponseID = objBizClass.EASave("Attribute", "AttributeID", arrFieldList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBizClass = Nothing

            'Update the database id textbox on the webpage
            DBID.Text = lResponseID

            'Check the notification criteria for this attribute
            strLoginID = Session("LoginID")
            objBizClass = CreateObject("BizClass.NET")
            blnReturnValue = objBizClass.CheckNotificationCriteria(DBID.Text, strLoginID, "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBizClass = Nothing

            If Session("Auditing") = "Enabled" Then
                Dim tmpArray(255) As Object
                tmpArray(0) = "ID = " & Session("RecordLockIncidentID")
                tmpArray(1) = "AuditField = '" & Replace(Attribute.Text, "'", "''") & "'"
                tmpArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                tmpArray(3) = "Action = 'Create'"
                tmpArray(4) = "EAModule = 'Incident'"
                Dim dtNow As Date = Now
                tmpArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                ' BeforeValue is whatever value Page_Load last stored in the session.
                tmpArray(6) = "BeforeValue = '" & Replace(Session("IncidentAttributeBeforeValue"), "'", "''") & "'"
                tmpArray(7) = "AfterValue = '" & Replace(AttributeValueTextBox.Text, "'", "''") & "'"
                objBizClass = CreateObject("BizClass.NET")
                blnReturnValue = objBizClass.EASave("Audit", "AuditID", tmpArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBizClass = Nothing
            End If
        Else

            ' CLng raises an error for text that is not numeric. With Tracing set to "False", that
            ' error goes to ErrorHandler.
            strWhereClause = "AttributeID = " & CLng(DBID.Text)
            strLoginID = Session("LoginID")
            lDBID = CLng(DBID.Text)
            objBizClass = CreateObject("BizClass.NET")
            ' The record ID, the where clause and the login ID are passed separately from the
            ' field array.
            lResponseID = objBizClass.EAUpdate(lDBID, "Attribute", strWhereClause, strLoginID, arrFieldList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBizClass = Nothing

            If Session("Auditing") = "Enabled" Then
                Dim tmpArray(255) As Object
                tmpArray(0) = "ID = " & Session("RecordLockIncidentID")
                tmpArray(1) = "AuditField = '" & Replace(Attribute.Text, "'", "''") & "'"
                tmpArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                tmpArray(3) = "Action = 'Modify'"
                tmpArray(4) = "EAModule = 'Incident'"
                Dim dtNow As Date = Now
                tmpArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                tmpArray(6) = "BeforeValue = '" & Replace(Session("IncidentAttributeBeforeValue"), "'", "''") & "'"
                tmpArray(7) = "AfterValue = '" & Replace(AttributeValueTextBox.Text, "'", "''") & "'"

                objBizClass = CreateObject("BizClass.NET")
                blnReturnValue = objBizClass.EASave("Audit", "AuditID", tmpArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBizClass = Nothing
            End If
        End If

        'Clear any dirty information in dirty arrays
        ClearDirtyData()

        'reload and redisplay the page
        Clear_Info()

        ' Passing False to Redirect and then calling CompleteRequest ends the request without a
        ' ThreadAbortException. The reload is not a postback, so Page_Load rebuilds the page from
        ' the session, and no record is selected because ClearDirtyData removed it.
        Response.Redirect("IncidentAttributes.aspx", False)
        Context.ApplicationInstance.CompleteRequest()

        ' The condition is never true, so ErrorHandler is reached only by the On Error jump.
        ' RaiseError receives the location text together with Erl() and Err.Description.
        If 1 = 0 Then
ErrorHandler:
            RaiseError("Modules/Incident/IncidentAttributes.aspx.vb SaveAttribute_Click line number " & Erl() & ": " & Err.Description)
        End If
    End Sub
End Class
