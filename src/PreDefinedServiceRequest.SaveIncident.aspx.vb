Imports System.diagnostics

Imports Biz.Common
Imports Biz.Database
Imports Biz.SLA
Imports ADODB

Partial Public Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the request on the form as an Incident, Change or Requisition row, depending on the
    ''' RequestType dropdown. It first builds Fields, an array of "Column = value" SQL fragments
    ''' taken from the controls. When IncidentID is blank it inserts through EASave, which returns
    ''' the new ID; otherwise it updates through EAUpdate with a where clause on that ID. After a
    ''' save, the stored row ID is flipped to its negative through EASQL, and the negated ID goes
    ''' into the RecordLock session keys. Finally ClearDirtyData runs and the page redirects to
    ''' itself, so the reloaded page reads those session keys.
    ''' </summary>
    Private Sub SaveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIncident.Click
        ' Errors jump to Block_Exit only when Tracing is "False". Otherwise they propagate to the
        ' caller.
        If Session("Tracing") = "False" Then On Error GoTo Block_Exit

        ' A stored LCID of zero or Nothing leaves the session locale unchanged.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = CInt(Session("LCID"))
        End If

        ' Redirect ends the response by raising ThreadAbortException, so nothing below runs for a
        ' timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim EasyAccess As Object
        Dim LoginID As String
        Dim IncidentIDValue As Object
        Dim IDCounter As Object
        Dim Results As Object
        ' Each used slot holds one fragment. Slots 3, 9 and 12 are never set and stay Nothing.
        Dim Fields(255) As Object

        Dim updateBizObject As Object
        Dim Tables As Object

        ' Priority is written unquoted through Val, so a value of "2" gives "Priority = 2", and
        ' blank text writes NULL.
        If Not IsNothing(Priority.SelectedItem) Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                Fields(0) = "Priority = " & Val(Priority.SelectedItem.Value)
            Else
                Fields(0) = "Priority = NULL"
            End If
        End If
        ' Doubling quotes keeps values inside the SQL literal: O'Neil becomes 'O''Neil'.
        If Not IsNothing(Status.SelectedItem) Then Fields(1) = "Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
        ' Only Incident Requests carry an SLA, and no selection falls back to 'Default SLA'.
        If RequestType.SelectedItem.Text = "Incident Request" Then
            If Not IsNothing(SLA.SelectedItem) Then
                Fields(2) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            Else
                Fields(2) = "SLAName = 'Default SLA'"
            End If
        End If

        ' Incident and Requisition Requests write Product, Version, Platform and DB. Any other
        ' type writes Tier1 to Tier4 into the same slots. A value of a single space is the blank
        ' placeholder entry and is saved as an empty string.
        If RequestType.SelectedItem.Text = "Incident Request" Or RequestType.SelectedItem.Text = "Requisition Request" Then
            If Not IsNothing(Product.SelectedItem) Then
                If Product.SelectedItem.Value <> " " Then
                    Fields(4) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(4) = "Product = ''"
                End If
            End If
        Else
            If Not IsNothing(Product.SelectedItem) Then
                If Product.SelectedItem.Value <> " " Then
                    Fields(4) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(4) = "Tier1 = ''"
                End If
            End If
        End If

        If RequestType.SelectedItem.Text = "Incident Request" Or RequestType.SelectedItem.Text = "Requisition Request" Then
            If Not IsNothing(Version.SelectedItem) Then
                If Version.SelectedItem.Value <> " " Then
                    Fields(5) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(5) = "Version = ''"
                End If
            End If
        Else
            If Not IsNothing(Version.SelectedItem) Then
                If Version.SelectedItem.Value <> " " Then
                    Fields(5) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(5) = "Tier2 = ''"
                End If
            End If
        End If

        If RequestType.SelectedItem.Text = "Incident Request" Or RequestType.SelectedItem.Text = "Requisition Request" Then
            If Not IsNothing(Platform.SelectedItem) Then
                If Platform.SelectedItem.Value <> " " Then
                    Fields(6) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(6) = "Platform = ''"
                End If
            End If
        Else
            If Not IsNothing(Platform.SelectedItem) Then
                If Platform.SelectedItem.Value <> " " Then
                    Fields(6) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(6) = "Tier3 = ''"
                End If
            End If
        End If

        If RequestType.SelectedItem.Text = "Incident Request" Or RequestType.SelectedItem.Text = "Requisition Request" Then
            If Not IsNothing(Database.SelectedItem) Then
                If Database.SelectedItem.Value <> " " Then
                    Fields(7) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(7) = "DB = ''"
                End If
            End If
        Else
            If Not IsNothing(Database.SelectedItem) Then
                If Database.SelectedItem.Value <> " " Then
                    Fields(7) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    Fields(7) = "Tier4 = ''"
                End If
            End If
        End If

        ' Summary is written for every type, even when empty.
        Fields(8) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        ' AssignedTo and AssignedToGroup save the item Text, not its Value.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                Fields(10) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                Fields(10) = "AssignedTo = ''"
            End If
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                Fields(11) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                Fields(11) = "AssignedToGroup = ''"
            End If
        End If

        ' These four columns are blanked on every save.
        Fields(13) = "BusinessUnit = ''"
        Fields(14) = "Site = ''"
        Fields(15) = "Organization = ''"
        Fields(16) = "Department = ''"

        If RequestType.SelectedItem.Text = "Incident Request" Then
            Fields(17) = "Inbound = 'ServiceRequest'"
        End If

        ' Resolution text goes to ResolutionSummary for incidents and to CompletionType for
        ' changes. Requisitions leave slot 18 unset.
        If RequestType.SelectedItem.Text = "Incident Request" Then
            If Not IsNothing(Resolution.Text) Then
                If Resolution.Text <> " " Then
                    Fields(18) = "ResolutionSummary = '" & Replace(Resolution.Text, "'", "''") & "'"
                Else
                    Fields(18) = "ResolutionSummary = ''"
                End If
            End If
        ElseIf RequestType.SelectedItem.Text = "Change Request" Then
            If Not IsNothing(Resolution.Text) Then
                If Resolution.Text <> " " Then
                    Fields(18) = "CompletionType = '" & Replace(Resolution.Text, "'", "''") & "'"
                Else
                    Fields(18) = "CompletionType = ''"
                End If
            End If
        End If
        ' Submitter is shown as the current login, on updates too.
        Submitter.Text = Session("LoginID")
        LoginID = Session("LoginID")
        If RequestType.SelectedItem.Text = "Incident Request" Then
            ' A blank ID means a new row. EASave returns the generated ID, which is shown before
            ' it is negated.
            If IncidentID.Text = "" Then
                EasyAccess = CreateObject("EasyAccess.biz")
                Results = EasyAccess.EASave("Incident", "IncidentID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccess = Nothing
                Me.IncidentID.Text = Results
                Me.IncidentLabel.Text = "Request " & Results

                'Mark record as being updated by this user.
                Results = Results * -1
                Session.Remove("RecordLockPreDefinedServiceRequestID")
                Session.Add("RecordLockPreDefinedServiceRequestID", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
                Session.Add("RecordLockPreDefinedServiceRequestIDTryAndGetLock", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestType")
                Session.Add("RecordLockPreDefinedServiceRequestType", "Incident Request")

            Else
                ' Tables is the where clause for EAUpdate, such as "IncidentID = 57". Val turns a
                ' non-numeric ID into 0.
                Tables = "IncidentID = " & Val(Me.IncidentID.Text)
                IDCounter = Me.IncidentID.Text
                updateBizObject = CreateObject("EasyAccess.biz")
                Results = updateBizObject.EAUpdate(IDCounter, "Incident", Tables, LoginID, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                updateBizObject = Nothing
            End If

            ' This runs after both insert and update. A positive ID such as 57 runs "Update
            ' Incident Set IncidentID = -57 Where IncidentID = 57". An ID that is already negative
            ' is left alone.
            IncidentIDValue = Me.IncidentID.Text
            LoginID = Session("LoginID")
            If IncidentIDValue > 0 Then
                EasyAccess = CreateObject("EasyAccess.biz")
                Results = EasyAccess.EASQL("Update Incident Set IncidentID = -" & Val(IncidentIDValue) & " Where IncidentID = " & Val(IncidentIDValue), Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccess = Nothing
            End If
        ElseIf RequestType.SelectedItem.Text = "Change Request" Then
            ' Unlike the incident branch, the ID text is trimmed here, so an ID of only spaces
            ' counts as new.
            If Trim(IncidentID.Text) = "" Then
                EasyAccess = CreateObject("EasyAccess.biz")
                Results = EasyAccess.EASave("Change", "ChangeID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccess = Nothing
                ' The stored ID is negated only when EASave returned a positive value. Results is
                ' then negated either way, so 12 becomes -12 on screen and in session.
                If Results > 0 Then
                    EasyAccess = CreateObject("EasyAccess.biz")
                    IncidentIDValue = EasyAccess.EASQL("Update Change Set ChangeID = -" & Results & " Where ChangeID = " & Results, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    EasyAccess = Nothing
                End If
                Results = Results * -1
                Session.Remove("RecordLockPreDefinedServiceRequestID")
                Session.Add("RecordLockPreDefinedServiceRequestID", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
                Session.Add("RecordLockPreDefinedServiceRequestIDTryAndGetLock", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestType")
                Session.Add("RecordLockPreDefinedServiceRequestType", "Change Request")
            Else
                ' On update, Results becomes whatever EAUpdate returns, and that value replaces
                ' the ID shown below.
                Tables = "ChangeID = " & Val(Me.IncidentID.Text)
                IDCounter = Me.IncidentID.Text
                updateBizObject = CreateObject("EasyAccess.biz")
                Results = updateBizObject.EAUpdate(IDCounter, "Change", Tables, LoginID, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                updateBizObject = Nothing
            End If
            ' Change and Requisition Requests lock the attribute editing controls after a save.
            ' The incident branch leaves them enabled.
            Me.RequestFieldsHeaderLabel.Enabled = False
            Me.RequestFieldLabel.Enabled = False
            Me.RequestFieldValueLabel.Enabled = False
            Me.RequestField.Enabled = False
            Me.RequestFieldValue.Enabled = False
            Me.SaveAttribute.Enabled = False
            Me.DeleteAttribute.Enabled = False
            Me.Yes.Enabled = False
            Me.No.Enabled = False
            Me.IncidentID.Text = Results
            Me.IncidentLabel.Text = "Change " & Results
        ElseIf RequestType.SelectedItem.Text = "Requisition Request" Then
            ' This mirrors the Change branch but targets the Requisition table and its
            ' RequisitionID key.
            If Trim(IncidentID.Text) = "" Then
                EasyAccess = CreateObject("EasyAccess.biz")
                Results = EasyAccess.EASave("Requisition", "RequisitionID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EasyAccess = Nothing
                If Results > 0 Then
                    EasyAccess = CreateObject("EasyAccess.biz")
                    IncidentIDValue = EasyAccess.EASQL("Update Requisition Set RequisitionID = -" & Results & " Where RequisitionID = " & Results, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    EasyAccess = Nothing
                End If
                Results = Results * -1
                Session.Remove("RecordLockPreDefinedServiceRequestID")
                Session.Add("RecordLockPreDefinedServiceRequestID", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
                Session.Add("RecordLockPreDefinedServiceRequestIDTryAndGetLock", Results)
                Session.Remove("RecordLockPreDefinedServiceRequestType")
                ' This value lasts only until the type key is rewritten after the branches.
                Session.Add("RecordLockPreDefinedServiceRequestType", "Requisition")
            Else
                Tables = "RequisitionID = " & Val(Me.IncidentID.Text)
                IDCounter = Me.IncidentID.Text
                updateBizObject = CreateObject("EasyAccess.biz")
                Results = updateBizObject.EAUpdate(IDCounter, "Requisition", Tables, LoginID, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                updateBizObject = Nothing
            End If
            Me.RequestFieldsHeaderLabel.Enabled = False
            Me.RequestFieldLabel.Enabled = False
            Me.RequestFieldValueLabel.Enabled = False
            Me.RequestField.Enabled = False
            Me.RequestFieldValue.Enabled = False
            Me.SaveAttribute.Enabled = False
            Me.DeleteAttribute.Enabled = False
            Me.Yes.Enabled = False
            Me.No.Enabled = False
            Me.IncidentID.Text = Results
            Me.IncidentLabel.Text = "Requisition " & Results
        End If

        ' Every branch's type key is replaced with the dropdown text, so a requisition ends up
        ' stored as "Requisition Request", not "Requisition".
        Session.Remove("RecordLockPreDefinedServiceRequestType")
        Session.Add("RecordLockPreDefinedServiceRequestType", RequestType.SelectedItem.Text)

        'Clear the content of these controls
        ClearDirtyData()

        ' The reload picks up the saved record through the session keys set above. The
        ' ThreadAbortException raised by this redirect reaches Block_Exit when the trap is on.
        Response.Redirect("PreDefinedServiceRequest.aspx")
Block_Exit:
        ' The redirect's thread abort is filtered out, so only real errors show a message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
