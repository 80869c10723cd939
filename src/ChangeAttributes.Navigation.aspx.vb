' Manages the attribute list for the change whose ID is in Session("RecordLockChangeID"). It
' handles deleting an attribute after a Yes/No confirmation, building a search filter, and
' checking permissions, and it redirects to the change's sibling pages. Each database action
' creates its own late-bound worker through CreateObject, calls EADelete, EASelect or EASave on
' it, and releases it. Most navigation handlers call SaveDirtyData before redirecting. Handlers
' that install On Error only do so when Session("Tracing") is "False"; otherwise errors propagate.
Imports Biz
Imports System.Web.UI.WebControls

Partial Public Class ChangeAttributes
    Inherits System.Web.UI.Page


    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' An unset Tracing value compares as an empty string, so it also leaves errors unhandled
        ' here.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' An expired session goes back to the login page before any database work runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        Dim TempDS As DataSet
        Dim ActionID As String
        Dim AttributeID As Long
        ' TryParse leaves 0 when DBID is not numeric. For example, ID 7 on change 42 gives
        ' "AttributeID = 7 AND EAModule = 'Change' AND EAModuleID = 42".
        Long.TryParse(DBID.Text, AttributeID)
        Dim ChangeID As Long
        Long.TryParse(Convert.ToString(Session("RecordLockChangeID")), ChangeID)
        Dim WhereClause As String = "AttributeID = " & AttributeID & " AND EAModule = 'Change' AND EAModuleID = " & ChangeID
        Dim WorkerObject As Object
        WorkerObject = CreateObject("SelriroClass.NET")
        ActionID = WorkerObject.EADelete("Attribute", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        WorkerObject = Nothing


        ' Rebuilds the dropdown after the delete. It starts with a blank item, followed by the
        ' change's distinct attribute names in ascending order, so a deleted name disappears once
        ' no other row uses it.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")
        WorkerObject = CreateObject("SelriroClass.NET")
        TempDS = WorkerObject.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim ItemDR As DataRow
        For Each ItemDR In TempDS.Tables(0).Rows
            AttributesList.Items.Add(New ListItem(ItemDR.Item("Attribute").ToString, ItemDR.Item("Attribute").ToString))
        Next
        TempDS.Dispose()
        WorkerObject = Nothing

        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots, but only the first eight are filled. Each slot is a "Field
            ' = value" fragment, and single quotes in session text are doubled so the SQL literal
            ' stays intact.
            Dim values(255) As Object
            values(0) = "ID = " & Session("RecordLockChangeID")
            values(1) = "AuditField = 'Service Request Field'"
            values(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            values(3) = "Action = 'Delete'"
            values(4) = "EAModule = 'Change'"
            ' The date parts are not zero-padded, so 9:05:03 is written as "9:5:3".
            values(5) = "AuditDate = '" & Now.Year & "-" & Now.Month & "-" & Now.Day & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "'"
            ' The before-value comes from the session, so it only reflects the deleted attribute
            ' if that value was stored before Yes was clicked.
            values(6) = "BeforeValue = '" & Replace(Session("ChangeAttributeBeforeValue"), "'", "''") & "'"
            values(7) = "AfterValue = ''"
            WorkerObject = CreateObject("SelriroClass.NET")
            ActionID = WorkerObject.EASave("Audit", "AuditID", values, Session("LoginType"), Session("LoginID"), Session.SessionID)
            WorkerObject = Nothing
        End If

        ' The form and pending dirty data are cleared before BindData reloads, so the deleted row
        ' is not saved back later.
        Call Clear_Info()

        Call ClearDirtyData()
        Call BindData()
        ' Captions are looked up in Application by language plus a suffix, for example "English
        ' Delete".
        SaveAttribute.Text = Application(Session("Language") & " Save")
        ' The highlighted row no longer exists, so its ID is dropped.
        Session.Remove("HighlightedChangeAttributeID")
        DeleteAttribute.Text = Application(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        ' Response.Redirect ends the request with a ThreadAbortException, which must not trigger
        ' the failure message. Any other error shows a client-side VBScript MsgBox.
        If Not TypeOf Err.GetException() Is Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Attribute could not be deleted."", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim AttributeSearchCriteria As String = ""
        Dim OperatorString As String = " And "

        ' Blank fields are skipped with GoTo. Because the attribute check runs first, it always
        ' takes the first branch, and the value check appends " And " only when both fields are
        ' filled.
        If Trim(Me.Attribute.Text).Length = 0 Then GoTo AttributeValueCheck
        If AttributeSearchCriteria = "" Then
            AttributeSearchCriteria = "Attribute LIKE '%" & Replace(Trim(Me.Attribute.Text), "'", "''") & "%'"
        Else
            AttributeSearchCriteria = AttributeSearchCriteria & OperatorString & "Attribute LIKE '%" & Replace(Trim(Me.Attribute.Text), "'", "''") & "%'"
        End If
AttributeValueCheck:
        If Trim(Me.AttributeValueTextBox.Text).Length = 0 Then GoTo Search
        If AttributeSearchCriteria = "" Then
            AttributeSearchCriteria = "AttributeValue LIKE '%" & Replace(Trim(Me.AttributeValueTextBox.Text), "'", "''") & "%'"
        Else
            AttributeSearchCriteria = AttributeSearchCriteria & OperatorString & "AttributeValue LIKE '%" & Replace(Trim(Me.AttributeValueTextBox.Text), "'", "''") & "%'"
        End If
' For example, change 42 with "disk" and "5" produces "EAModule = 'Change' AND EAModuleID = 42 AND
' (Attribute LIKE '%disk%' And AttributeValue LIKE '%5%')". When both fields are blank, only the
' change filter remains.
Search:

        ' The criteria always filters on the current change.
        If AttributeSearchCriteria = "" Then
            AttributeSearchCriteria = "EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID")
        Else
            AttributeSearchCriteria = "EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID") & " AND (" & AttributeSearchCriteria & ")"
        End If
        ' The old criteria is replaced in the session before BindData runs.
        Session.Remove("AttributeSearchCriteria")
        Session.Add("AttributeSearchCriteria", AttributeSearchCriteria)
        Call BindData()
        Exit Sub
' Search errors are ignored, and the grid keeps whatever it showed before.
ErrorHandler:
    End Sub

    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "Contact" Then

        End If
        ' Checks Read, Create and Delete rights on the Change module in turn. The login ID has its
        ' quotes doubled before each check.
        Call CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
        Call CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change")
        Call CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change")
        Exit Function
ErrorHandler:
    End Function

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        ' Turning off the handler keeps the redirect's ThreadAbortException from showing the
        ' "could not be saved" message. Only a failure in SaveDirtyData reaches ErrorHandler.
        On Error GoTo 0
        Response.Redirect("ChangeAudit.aspx")
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The changes could not be saved."", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Declining deletes nothing. It only restores the Delete button and disables the
        ' confirmation pair.
        DeleteAttribute.Text = Application(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The session is abandoned before the redirect, so the next request finds no LoggedIn
        ' value.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause and no tracing guard, so any error from SaveDirtyData
    ''' propagates.
    ''' </summary>
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call SaveDirtyData()
        Response.Redirect("Change.aspx")
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        ' The ImpactedAreas button opens the impacted areas page.
        Response.Redirect("ChangeImpactedAreas.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        Response.Redirect("ChangeFinance.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' This handler has no On Error guard, so a failure while saving surfaces as an unhandled error
    ''' instead of a redirect.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click

        Call SaveDirtyData()
        Response.Redirect("ChangeWorklog.aspx")
    End Sub

    ''' <summary>
    ''' Despite its name, this handler leads to the approvals page.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        Call SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call SaveDirtyData()
        Response.Redirect("Attachments.aspx")
    End Sub

    Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call SaveDirtyData()
        Response.Redirect("ChangeAssociations.aspx")
    End Sub

    ''' <summary>
    ''' Incident_Click and IncidentButton_Click both save and return to Change.aspx; only this one
    ''' is guarded by the tracing check.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        Response.Redirect("Change.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call SaveDirtyData()
        Response.Redirect("ChangeAssociations.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one skips SaveDirtyData, so pending edits are not
    ''' saved before leaving.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click

        Response.Redirect("ChangeConsole.aspx")
    End Sub

End Class
