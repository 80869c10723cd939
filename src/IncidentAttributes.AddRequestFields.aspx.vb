' Handles the incident attribute page's button clicks. Adding a new set of request fields reads
' every attribute of the incident whose ID is in Session("PreDefinedServiceRequestID"). It saves a
' separator attribute on the incident whose ID is in Session("RecordLockIncidentID"), then saves a
' copy of each attribute that was read onto that same incident. Each save runs a notification
' check on the returned ID, and BindData is called at the end. The other handlers only redirect to
' sibling pages.
Imports System
Imports System.Data
Imports System.Web.UI
Imports Microsoft.VisualBasic

Partial Public Class IncidentAttributes
    Inherits System.Web.UI.Page

    Private Sub AddNewSetOfRequestFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewSetOfRequestFields.Click
        ' Errors jump to the label at the end only when Session("Tracing") holds "False". With any
        ' other value, errors propagate to ASP.NET.
        If Session("Tracing") = "False" Then On Error GoTo LocalErrorHandler
        Dim iBizObject As Object
        Dim cSQL(255) As Object
        Dim dsRequestAttributes As DataSet
        Dim drRequestAttribute As DataRow
        Dim lAttributeID, lNewAttributeID As Long
        Dim sCriteria As String
        Dim sSearchString As String
        Dim sDynamicDate As String

        ' Nothing happens unless the source request ID is present and numeric, since it is cast to
        ' Integer and concatenated into the filter.
        If Not IsNothing(Session("PreDefinedServiceRequestID")) Then
            If IsNumeric(Session("PreDefinedServiceRequestID")) Then
                'Get existing attributes
                iBizObject = CreateObject("BizClass.NET")
                ' Reads up to 9999 rows sorted by Attribute ascending. The copies below are saved
                ' in this order, after the separator.
                dsRequestAttributes = iBizObject.EAGet("Attribute", "*", "EAModule = 'Incident' and EAModuleID = " & CType(Session("PreDefinedServiceRequestID"), Integer), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                'Add a new set of request fields by copying new field followed by the existing fields.
                'Add a new blank ("*********  Next Set of Request Fields *********") attribute at beginning
                cSQL(0) = "Attribute = '*********  Next Set of Request Fields *********'"
                ' The separator row uses the fixed banner name and this placeholder value, so the
                ' user can see where the new set begins.
                cSQL(1) = "AttributeValue = 'Please provide comment here...'"
                cSQL(2) = "EAModule = 'Incident'"
                ' The target incident is the record-locked one, which can differ from the source
                ' request read above.
                cSQL(3) = "EAModuleID = " & CType(Session("RecordLockIncidentID"), String)
                cSQL(4) = "AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'"
                'Last modified date
                sDynamicDate = ""
                ' Each date part is written without zero padding, so nine minutes past nine
                ' becomes "9:9" rather than "09:09".
                If Not Trim(CType(Date.Now, String)).Length = 0 And IsDate(Date.Now) Then
                    Dim dtNow As Date = Date.Now
                    sDynamicDate = CType(Year(dtNow), String) & "-" & CType(Month(dtNow), String) & "-" & CType(Day(dtNow), String) & " " & CType(Hour(dtNow), String) & ":" & CType(Minute(dtNow), String) & ":" & CType(Second(dtNow), String)
                    cSQL(6) = "LastModifiedDate = '" & Trim(sDynamicDate) & "'"
                Else
                    cSQL(6) = "LastModifiedDate = NULL"
                End If
                'Last modified by
                If Trim(CType(Session("LoginID"), String)).Length > 0 Then
                    ' When LoginID is blank this slot keeps whatever it held before. Slots 5 and 7
                    ' are never set and stay Nothing.
                    cSQL(8) = "LastModifiedBy = '" & Trim(Replace(CType(Session("LoginID"), String), "'", "''")) & "'"
                End If
                sCriteria = "AttributeID = " & CType(Session("RecordLockIncidentAttributeID"), String)
                sSearchString = Replace(CType(Session("LoginID"), String), "'", "''")
                lAttributeID = CType(Session("RecordLockIncidentAttributeID"), Long)
                iBizObject = CreateObject("BizClass.NET")
                ' EASave returns the ID of the inserted row, and the notification check below
                ' needs that ID.
                lNewAttributeID = iBizObject.EASave("Attribute", "AttributeID", cSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
                iBizObject = Nothing
                '#2012-10-16 - Convert all attribute field update trigger to use L2C2 feature (Using external SP)
                iBizObject = CreateObject("BizClass.NET")
                ' The notification check runs after each save, keyed on the new row's ID.
                iBizObject.CheckNotificationCriteria(lNewAttributeID, Replace(CType(Session("LoginID"), String), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
                iBizObject = Nothing

                ' The same cSQL array is reused for every row. Each slot is overwritten per row,
                ' except slot 8 when LoginID is blank.
                For Each drRequestAttribute In dsRequestAttributes.Tables(0).Rows
                    cSQL(0) = "Attribute = '" & Replace(drRequestAttribute.Item("Attribute").ToString, "'", "''") & "'"
                    ' Values are trimmed and single quotes are doubled before being embedded in
                    ' the quoted SQL fragment. Attribute names are not trimmed.
                    cSQL(1) = "AttributeValue = '" & Replace(Trim(drRequestAttribute.Item("AttributeValue").ToString), "'", "''") & "'"
                    cSQL(2) = "EAModule = 'Incident'"
                    cSQL(3) = "EAModuleID = " & CType(Session("RecordLockIncidentID"), String)
                    cSQL(4) = "AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'"

                    sDynamicDate = ""
                    If Not Trim(CType(Date.Now, String)).Length = 0 And IsDate(Date.Now) Then
                        Dim dtNow As Date = Date.Now
                        sDynamicDate = CType(Year(dtNow), String) & "-" & CType(Month(dtNow), String) & "-" & CType(Day(dtNow), String) & " " & CType(Hour(dtNow), String) & ":" & CType(Minute(dtNow), String) & ":" & CType(Second(dtNow), String)
                        cSQL(6) = "LastModifiedDate = '" & Trim(sDynamicDate) & "'"
                    Else
                        cSQL(6) = "LastModifiedDate = NULL"
                    End If

                    'Last modified by
                    If Trim(CType(Session("LoginID"), String)).Length > 0 Then
                        cSQL(8) = "LastModifiedBy = '" & Trim(Replace(CType(Session("LoginID"), String), "'", "''")) & "'"
                    End If

                    sCriteria = "AttributeID = " & CType(Session("RecordLockIncidentAttributeID"), String)
                    sSearchString = Replace(CType(Session("LoginID"), String), "'", "''")
                    lAttributeID = CType(Session("RecordLockIncidentAttributeID"), Long)
                    iBizObject = CreateObject("BizClass.NET")
                    ' Each copy is saved as a new row. If a save fails partway, the rows already
                    ' saved stay in place and the error handler ends the sub.
                    lNewAttributeID = iBizObject.EASave("Attribute", "AttributeID", cSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    iBizObject = Nothing
                    '#2012-10-16 - Convert all attribute field update trigger to use L2C2 feature (Using external SP)
                    iBizObject = CreateObject("BizClass.NET")
                    ' Each saved copy gets its own notification check, keyed on that copy's new
                    ' ID.
                    iBizObject.CheckNotificationCriteria(lNewAttributeID, Replace(CType(Session("LoginID"), String), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    iBizObject = Nothing
                Next
                dsRequestAttributes.Dispose()
                iBizObject = Nothing
                ' Refreshes the page's data after the copies are saved; this call runs only when
                ' the source ID was valid.
                BindData()
            End If
        End If
' Reached on normal completion and when an error occurs under the handler; in both cases the sub
' just ends.
LocalErrorHandler:
    End Sub

    '#2012-09-10 - Disable and hide this feature (Not in use)
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        ' Reloads this same page.
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        ' Moves to the approvals page for the incident.
        Response.Redirect("IncidentApprovals.aspx")
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Opens the help console.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
