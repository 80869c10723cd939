Imports System.Data.OleDb
Imports ADODB
Imports System.Drawing.Color
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class PreDefinedServiceRequest : Inherits System.Web.UI.Page

#Region " Data Controls "

#End Region


    Public Sub ClearDirtyData()
        ' Any error jumps to the empty handler at the end, so removal failures are ignored.
        On Error GoTo ErrorHandler

        'You don't need to remove every item set in SaveDirtyData, just the ones that might conflict with a dropdown setting if the user tries to change the dropdown value
        Session.Remove("PreDefinedServiceRequestSummary")
        Session.Remove("PreDefinedServiceRequestSummary")

        Session.Remove("PreDefinedServiceRequestPriority")
        Session.Remove("PreDefinedServiceRequestStatus")
        Session.Remove("PreDefinedServiceRequestSLA")
        Session.Remove("PreDefinedServiceRequestProduct")
        Session.Remove("PreDefinedServiceRequestVersion")
        Session.Remove("PreDefinedServiceRequestPlatform")
        Session.Remove("PreDefinedServiceRequestDatabase")
        Session.Remove("PreDefinedServiceRequestAssignedToGroup")
        Session.Remove("PreDefinedServiceRequestAssignedTo")
        Session.Remove("PreDefinedServiceRequestResolution")
        Session.Remove("PreDefinedServiceRequestWorklogEntry")
        Session.Remove("PreDefinedServiceRequestWorklogDate")

        ' These hold the field and value typed before a save, kept so the form can be refilled.
        Session.Remove("ServiceRequestRequestField")
        Session.Remove("ServiceRequestRequestFieldValue")

ErrorHandler:

    End Sub


    Private Sub SetFocus(ByVal ctrl As Control)
        Dim focusScript As String = _
            "<script language='javascript'>" & _
            "document.getElementById('" & ctrl.ClientID & _
            "').focus();</script>"
        ' All calls share the key "FocusScript", so only the first focus request per page render
        ' is emitted.
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("ServiceRequestAttributesPageIndex")
        ' The new page index is kept in session so it survives the redirect after a save or click.
        Session.Add("ServiceRequestAttributesPageIndex", DataGrid1.CurrentPageIndex)

        ' The stored highlight is a page-relative row index and would mark the wrong row on the
        ' new page.
        Session.Remove("HighlightedPreDefinedServiceRequestAttributeID")

        BindData()

    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Errors are trapped only when Tracing is exactly "False", and the handler just ends the
        ' sub, so failures are silent; any other value lets errors surface.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Not e.CommandName = "Attribute_Click" Then
            Exit Sub
        End If

        ' DataKeys holds only the rows on the current page, so it is indexed by the page-relative
        ' ItemIndex.
        Dim RecordLockKey As String = DataGrid1.DataKeys(e.Item.ItemIndex)

        'Highlighted row
        Session.Remove("HighlightedPreDefinedServiceRequestAttributeID")
        ' This stores the row position on the current page, not the record ID, so it is cleared
        ' whenever the page changes.
        Session.Add("HighlightedPreDefinedServiceRequestAttributeID", e.Item.ItemIndex)

        Session.Remove("RecordLockPreDefinedServiceRequestAttributeID")
        Session.Add("RecordLockPreDefinedServiceRequestAttributeID", RecordLockKey)

        ' The page is reloaded so it renders from the session values just set.
        Response.Redirect("PreDefinedServiceRequest.aspx")

ErrorHandler:

    End Sub

    Public Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim BoundColumn As BoundColumn
        Dim ButtonColumn As ButtonColumn
        Dim RequestSQL As String

        'Create and bind sections data grid
        'Check if need to lock
        If Not IsNothing(Session("RecordLockPreDefinedServiceRequestID")) Then
            'user is viewing only, and update and add not allowed
            'User's view is based on a Predefined Service Request to view
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                If Not IsNothing(Session("AttributeSearchCriteria")) Then
                    Session.Remove("AttributeSearchCriteria")
                    ' This filter limits the grid to attributes of the locked incident.
                    Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID"))
                    RequestSQL = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID")
                Else
                    RequestSQL = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID")
                End If
            Else
                If Not IsNothing(Session("AttributeSearchCriteria")) Then
                    RequestSQL = "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID")
                    Session.Remove("AttributeSearchCriteria")
                    ' This filter limits the grid to attributes of the locked change request.
                    Session.Add("AttributeSearchCriteria", "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID"))
                Else
                    RequestSQL = "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID")
                End If
            End If
        Else
            'Blank Predefined Service Request
            RequestSQL = "1=2"
        End If

        Dim RequestRS As New ADODB.Recordset
        Dim Reference As Object = CreateObject("BeldaLia.biz")
        'Get all the attributes for this incident

        RequestRS = Reference.EAGet("Attribute", "*", RequestSQL, 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim RequestRecordCount As Object = RequestRS.RecordCount

        Dim RequestDA As OleDbDataAdapter = New OleDbDataAdapter()
        Dim RequestDS As DataSet = New DataSet()
        ' The ADODB recordset is copied into a new DataSet as table "Results", which is the
        ' Tables(0) bound below.
        RequestDA.Fill(RequestDS, RequestRS, "Results")

        'Create columns for data grid
        DataGrid1.Columns.Clear()

        'RecordID (Attribute_ID) (hidden)
        BoundColumn = New BoundColumn
        ' The header of this hidden ID column is looked up from application state under
        ' "<Language> Attribute_ID".
        BoundColumn.HeaderText = Application.Item(Session("Language") & " Attribute_ID")
        BoundColumn.DataField = "AttributeID"
        BoundColumn.ItemStyle.ForeColor = Blue
        BoundColumn.Visible = False
        DataGrid1.Columns.Add(BoundColumn)

        'Request Field
        ButtonColumn = New ButtonColumn
        ButtonColumn.HeaderText = "Request Field"
        ButtonColumn.DataTextField = "Attribute"
        ' This command name must match the one DataGrid1_Click checks for, or row clicks are
        ' ignored.
        ButtonColumn.CommandName = "Attribute_Click"
        ButtonColumn.ItemStyle.ForeColor = Blue
        DataGrid1.Columns.Add(ButtonColumn)

        'Request Value
        BoundColumn = New BoundColumn
        BoundColumn.HeaderText = "Value"
        BoundColumn.DataField = "AttributeValue"
        DataGrid1.Columns.Add(BoundColumn)

        'If recordcount is less then 20 don't use paging
        If RequestRecordCount < 20 Then
            'This is the page index number, it is 0 not 1
            DataGrid1.CurrentPageIndex = 0
        End If

        ' The page index is reset above for short lists so that an index left from a longer list
        ' cannot point past the only page.
        DataGrid1.DataSource = RequestDS.Tables(0)
        DataGrid1.DataBind()

        ' The grid is hidden when no rows bind, which includes the blank request case.
        If DataGrid1.Items.Count = 0 Then
            DataGrid1.Visible = False
        Else
            DataGrid1.Visible = True
        End If

        RequestDA.Dispose()
        Reference = Nothing

        Exit Sub

ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    Private Sub SaveAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Validate that something has been entered/selected
        If Trim(Me.RequestField.Text) = "" And Trim(Me.RequestField.Text) = "" Then
            ' Only the field name is required, and an empty value is saved as ''. The message runs
            ' as a client-side VBScript MsgBox, with text looked up by language prefix.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify a Service Request field.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Dirty helper routine to save form contents to a session variable before update or insert any change to the db
        'When validation fails for an edit, the user is immediately transfered to the page in the edit mode
        'and the data is prefilled with what is in the db, then if the user clicks the cancel button, with the original data
        'it is transfered back to the page in the view mode (as currently done for ever other page in the application)
        'If the user wants to just return to where they where the SaveDirtyData routine is required
        SaveDirtyData()

        'Everything that needs to be added or updated added to the array for the update SP
        Dim UpdateCriteria(255) As Object
        Dim AttributeRS As ADODB.Recordset
        AttributeRS = New ADODB.Recordset

        Dim ObjectID As String
        Dim RequestSubmitter As Object
        Dim ATTRIBUTERecordCount As Object

        'Values that cannot be null, entered data is validated against these requirements
        'before attempting to add of update the db, so default values are not required
        'Many of these will already have a default value at the db, as the user is not
        'allowed to enter a null value if there is a db default value is will already be
        'prefilled into the form so the user is forced to change it

        'validate the entry/selection
        If Trim(Me.RequestField.Text).Length <> 0 Then
            ' Single quotes are doubled so the text stays inside the SQL literal, e.g. O'Brien is
            ' sent as 'O''Brien'.
            UpdateCriteria(0) = "Attribute = '" & Replace(Trim(Me.RequestField.Text), "'", "''") & "'"
        Else
            UpdateCriteria(0) = "Attribute = ''"
        End If

        If Trim(Me.RequestFieldValue.Text).Length <> 0 Then
            UpdateCriteria(1) = "AttributeValue = '" & Replace(Trim(Me.RequestFieldValue.Text), "'", "''") & "'"
        Else
            UpdateCriteria(1) = "AttributeValue = ''"
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            UpdateCriteria(2) = "EAModule = 'Incident'"
        Else
            UpdateCriteria(2) = "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "'"
        End If

        ' The request ID is concatenated without quotes, so the session value must be numeric.
        UpdateCriteria(3) = "EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID")

        UpdateCriteria(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Check if the attribute already exists
        If Session("RecordLockPreDefinedServiceRequestAttributeID") = "" Then
            Dim Reference As Object
            Reference = CreateObject("BeldaLia.biz")

            'Check if the attribute already exists
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                ' The duplicate check uses the same trimmed, quote-doubled text that is saved, and
                ' it is scoped to the module and request ID, so the same field name may exist on
                ' other requests.
                AttributeRS = Reference.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Me.RequestField.Text), "'", "''") & "' and EAModule = 'Incident' and EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                AttributeRS = Reference.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Me.RequestField.Text), "'", "''") & "' and EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' and EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ATTRIBUTERecordCount = AttributeRS.RecordCount

            If ATTRIBUTERecordCount > 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Attribute already exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                AttributeRS.Close()
                Reference = Nothing
                Exit Sub
            End If

            AttributeRS.Close()
            Reference = Nothing

            'Validate that unique Request Field value

            If Session("RecordLockServiceRequest") = "" Then

                Dim CreateDateTime As String

                If Trim(System.DateTime.Now).Length <> 0 And IsDate(System.DateTime.Now) Then
                    CreateDateTime = ""
                    ' The parts are not zero padded, so month 3, day 5 at 09:07:02 gives "-3-5
                    ' 9:7:2" after the year.
                    Dim dtNow As Date = System.DateTime.Now
                    CreateDateTime = Year(dtNow) & "-" & _
                        Month(dtNow) & "-" & _
                        Day(dtNow) & " " & _
                        Hour(dtNow) & ":" & _
                        Minute(dtNow) & ":" & _
                        Second(dtNow)
                    ' CreateDate is stamped only when adding, never on an edit.
                    UpdateCriteria(5) = "CreateDate = '" & Trim(CreateDateTime) & "'"
                Else
                    UpdateCriteria(5) = "CreateDate = NULL"
                End If

            End If 'RecordLockServiceRequest = ""

            ' always add these
            Dim LastModifiedDateTime As String

            If Trim(System.DateTime.Now).Length <> 0 And IsDate(System.DateTime.Now) Then

                LastModifiedDateTime = ""
                Dim dtNow As Date = System.DateTime.Now
                LastModifiedDateTime = Year(dtNow) & "-" & _
                    Month(dtNow) & "-" & _
                    Day(dtNow) & " " & _
                    Hour(dtNow) & ":" & _
                    Minute(dtNow) & ":" & _
                    Second(dtNow)

                UpdateCriteria(6) = "LastModifiedDate = '" & Trim(LastModifiedDateTime) & "'"
            Else
                UpdateCriteria(6) = "LastModifiedDate = NULL"
            End If

            'exclude if doing an edit
            If Session("RecordLockServiceRequestAttributeID") = "" Then
                ' Submitter is written only on add, so it keeps the original author;
                ' LastModifiedBy below is written on every add.
                If Trim(Session("LoginID")).Length <> 0 Then
                    RequestSubmitter = Trim(Session("LoginID"))
                    UpdateCriteria(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
            End If

            If Trim(Session("LoginID")).Length <> 0 Then
                UpdateCriteria(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            Reference = CreateObject("BeldaLia.biz")
            Dim AttributeID As Long

            'Add the record
            AttributeID = Reference.EASave("Attribute", "AttributeID", UpdateCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

            Reference = Nothing

        Else 'Edit existing attribute

            ' On an edit only slots 0 to 4 are filled, because the CreateDate, LastModifiedDate,
            ' Submitter and LastModifiedBy slots are set only in the add branch above.
            ObjectID = "AttributeID = " & Session("RecordLockPreDefinedServiceRequestAttributeID")

            Dim AttributeAgentID As String
            AttributeAgentID = Session("LoginID")

            Dim HistoricalAttributeID As Long
            HistoricalAttributeID = Session("RecordLockPreDefinedServiceRequestAttributeID")

            Dim Reference As Object = CreateObject("BeldaLia.biz")
            Dim Result As Long

            Result = Reference.EAUpdate( _
                    HistoricalAttributeID, _
                    "Attribute", _
                    ObjectID, _
                    AttributeAgentID, _
                    UpdateCriteria, _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID _
                    )

            Reference = Nothing

        End If

        BindData()

        ' Clearing the selected attribute returns the reloaded page to add mode.
        Session.Remove("RecordLockPreDefinedServiceRequestAttributeID")

        'Put things back in display mode
        RequestField.Text = ""
        RequestFieldValue.Text = ""

        Session.Remove("RecordLockServiceRequestAttributeIDTryAndGetLock")

        'remove dirty data here (all that SaveDirtyData kept, not only the request field)
        ClearDirtyData()

        'reload page to reset everything

        Response.Redirect("PreDefinedServiceRequest.aspx")

        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    Private Sub DeleteAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click

        ' Delete does not remove anything itself; it only arms Yes and No and disables itself
        ' until one is chosen.
        Yes.Enabled = True
        No.Enabled = True
        DeleteAttribute.Text = "Are you sure?"
        DeleteAttribute.Enabled = False

    End Sub

    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click

        ' This puts the delete controls back into their unarmed state.
        Yes.Enabled = False
        No.Enabled = False
        DeleteAttribute.Text = "Delete Request Field"
        DeleteAttribute.Enabled = True

    End Sub

End Class
