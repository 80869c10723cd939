Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the field grid for the current request from the Attribute table and stores the
    ''' filter in Session("AttributeSearchCriteria") so other pages query the same rows.
    ''' </summary>
    Sub BindData()
        ' The error handler is armed only when tracing is "False". With tracing on, errors
        ' surface, and with it off any error jumps to the end of the method and is shown.
        If Session("Tracing") = "False" Then 'Check for Tracing
            On Error GoTo ErrorHandler
        End If

        Dim DateTimeColumn As BoundColumn
        Dim ButtonColumn1 As ButtonColumn

        'REGION:  Use the below section for pulling data from the Database
        Dim SQLString As String

        'REGION:  Load the ServiceRequestAttribute selectbox
        If Not Trim(IncidentID.Text) = "" Then
            'Determine if Change or Incident Request

            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then 'Note: PreDefinedServiceRequestType indicates which type of Servicerequest modulename we are dealing with
                'Prevent Query of all ServiceRequestAttributes from Incident when Incident does not have a valid IncidentID
                If Not IsNothing(Session("RecordLockServiceRequestID")) Then
                    'Enable Attribute and Response page to load sucessfully
                    'Make sure AttributeSearchCriteria is always set when our save method is EASave
                    If Not IsNothing(Session("AttributeSearchCriteria")) Then
                        'Remove the AttributeSearchCriteria if it existS (It will exist by default if we change EAModuleID on the DynamicList page)
                        Session.Remove("AttributeSearchCriteria")
                        ' The criteria is replaced only when one already exists, so a filter left
                        ' from another request is pointed at this request's ID.
                        Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockServiceRequestID"))
                        SQLString = Session("AttributeSearchCriteria")

                    Else
                        SQLString = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockServiceRequestID")
                    End If
                Else
                    ' The condition is always false, so no rows come back and the grid is hidden
                    ' further down.
                    SQLString = "1=2"
                End If
            Else 'Assume Request is a  Change Request
                If Not IsNothing(Session("RecordLockServiceRequestID")) Then
                    'Make sure AttributeSearchCriteria is always set when our save method is EASave
                    If Not IsNothing(Session("AttributeSearchCriteria")) Then
                        'Remove the AttributeSearchCriteria if it existS (It will exist by default if we change EAModuleID on the DynamicList page)
                        Session.Remove("AttributeSearchCriteria")
                        Session.Add("AttributeSearchCriteria", "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = " & Session("RecordLockServiceRequestID"))
                        SQLString = Session("AttributeSearchCriteria")
                    Else
                        SQLString = "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = " & Session("RecordLockServiceRequestID")
                    End If
                Else
                    SQLString = "1=2"
                End If
            End If
        Else
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then 'Note: PreDefinedServiceRequestType indicates which type of Servicerequest modulename we are dealing with
                Session.Remove("AttributeSearchCriteria")
                ' A request with no ID yet keeps its fields under EAModuleID 0, limited to the
                ' current agent's rows. Quotes in the login are doubled so the string literal
                ' stays intact.
                Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'")
                SQLString = "EAModule = 'Incident' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else 'Assume Request is a  Change Request
                Session.Remove("AttributeSearchCriteria")
                Session.Add("AttributeSearchCriteria", "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'")
                SQLString = "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'" 'Showing all ServiceRequestAttributes for IncidentID = 0 (Default New Incident/Change)
            End If
        End If

        'Instantiate the Data Access Layer Component and pass the BusObjPath Paramenter to specify which Object to instantiate
        Dim RS As New ADODB.Recordset
        Dim objAccess As Object = CreateObject("EasyAccess.biz")
        ' At most 9999 rows, ordered by AttributeID, so row positions stay stable between
        ' postbacks.
        RS = objAccess.EAGet("Attribute", "AttributeID, Attribute, AttributeValue", SQLString, 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim RC As Object = RS.RecordCount
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        Dim ds As New DataSet

        ' Fill the Dataset with the Recordset
        adapter.Fill(ds, RS, "Results")

        'Assign the DataGrid to the Recordset
        DataGrid1.Columns.Clear()


        ' The hidden AttributeID column must stay first, because NextButton_Click reads the ID
        ' from Cells(0).
        DateTimeColumn = New BoundColumn()
        DateTimeColumn.HeaderText = Application(Session("Language") & " Attribute_ID")
        DateTimeColumn.DataField = "AttributeID"
        DateTimeColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DateTimeColumn.Visible = False
        DataGrid1.Columns.Add(DateTimeColumn)

        ButtonColumn1 = New ButtonColumn()
        ButtonColumn1.HeaderText = "Request Field"
        ButtonColumn1.DataTextField = "Attribute"
        ' ItemCommand events from this column carry this command name.
        ButtonColumn1.CommandName = "Attribute_Click"
        ButtonColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonColumn1)

        Dim DateCreated As New BoundColumn
        DateCreated.HeaderText = "Value"
        DateCreated.DataField = "AttributeValue"
        DataGrid1.Columns.Add(DateCreated)

        'Determine if paging is needed
        If RC < 20 Then
            ' Fewer than 20 rows fit on one page, so the page index is reset to keep it within
            ' range.
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()


        'This section is for view on screen
        If DataGrid1.Items.Count = 0 Then
            ' Hiding the grid covers the "1=2" case and any request without fields.
            DataGrid1.Visible = False
        Else
            Dim CurrentStart As Integer
            Dim CurrentEnd As Integer
            DataGrid1.Visible = True
            ' Assumes 20 rows per page. For example, page index 1 with 5 rows gives rows 21 to 25.
            CurrentStart = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            CurrentEnd = CurrentStart + DataGrid1.Items.Count - 1
        End If

        'Clean-up the objects from memory
        adapter.Dispose()
        objAccess = Nothing
        Exit Sub

' Only errors reach this label, and they are shown in a message.
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Saves the edited field, runs the notification check, writes an audit row if the value
    ''' changed, then moves the highlight to the next row and reloads the page.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        If Session("Tracing") = "False" Then 'Check for Tracing
            On Error GoTo ErrorHandler
        End If

        Dim objAccess As Object
        Dim Udcriteria(255) As Object
        Dim UDRetVal As VariantType
        Dim UDAuditRetVal As Boolean
        Dim UDAgentID As String
        Dim UDRS As New ADODB.Recordset
        Dim SelectedAttributeID As Object

        'Process for Saving the ServiceRequestData

        SaveDirtyData() 'Do not allow further processing until all changes in the current Record have been saved.  If user cancels, then stop processing

        ' START NORMAL SERVICEREQUESTDYNAMICATTRIBUTE PROCESSING
        If Not IsNothing(Session("RecordLockIncidentAttributeID")) Then 'Check that we have an IncidentAttributeID before querying Database
            'NOTE: AttributeID with blank on Service Request Attributes

            If IsNumeric(Session("RecordLockIncidentAttributeID")) Then 'Add a Check to make sure the Cstm_ServiceRequestAttributeID is numeric

                Dim UDServiceRequestAttributeID As VariantType
                Dim UDWhereClause As String


                'Setup Criteria Values
                If Trim(RequestField.Text).Length Then
                    Udcriteria(0) = "Attribute = '" & Replace(Trim(RequestField.Text), "'", "''") & "'"
                Else
                    ' An empty field is saved as an empty string, not NULL.
                    Udcriteria(0) = "Attribute = ''"
                End If

                If Trim(RequestFieldValue.Text).Length Then
                    Udcriteria(1) = "AttributeValue = '" & Replace(Trim(RequestFieldValue.Text), "'", "''") & "'"
                Else
                    Udcriteria(1) = "AttributeValue = ''"
                End If
                ' Slots 2 and 3 are left empty, and only slots 0, 1 and 4 to 8 are filled.
                Udcriteria(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

                If Not (Trim(Date.Now).Length = 0) And IsDate(Date.Now) Then
                    'New logic 1.5.4
                    Dim UniqueDateTimeName As String = ""
                    ' No zero padding is applied, so a time of 9:05:04 is written as 9:5:4.
                    Dim dtNow As Date = Date.Now
                    UniqueDateTimeName = Year(dtNow) & "-" & Month(dtNow) & "-" & DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    Udcriteria(5) = "CreateDate = '" & Trim(UniqueDateTimeName) & "'"
                Else
                    Udcriteria(5) = "CreateDate = NULL" 'Not suposed to happen but preventative processing
                End If
                If Not (Trim(Date.Now).Length = 0) And IsDate(Date.Now) Then
                    'New logic 1.5.4
                    Dim UniqueDateTimeName As String = ""
                    Dim dtNow As Date = Date.Now
                    UniqueDateTimeName = Year(dtNow) & "-" & Month(dtNow) & "-" & DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    Udcriteria(6) = "LastModifiedDate = '" & Trim(UniqueDateTimeName) & "'"
                Else
                    Udcriteria(6) = "LastModifiedDate = NULL" 'Not suposed to happen but preventative processing
                End If
                ' Submitter and LastModifiedBy are added only when a login is present. Otherwise
                ' the slot stays empty.
                If Trim(Session("LoginID")).Length Then
                    Dim Submitter As Object
                    Submitter = Trim(Session("LoginID"))
                    Udcriteria(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If

                If Trim(Session("LoginID")).Length Then
                    Udcriteria(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
                UDWhereClause = "AttributeID = " & Session("RecordLockIncidentAttributeID")
                UDAgentID = Replace(Session("LoginID"), "'", "''")

                UDServiceRequestAttributeID = Session("RecordLockIncidentAttributeID")

                'Instantiate the Data Access Layer Component and pass the Business Object to invoke
                objAccess = CreateObject("EasyAccess.biz")
                UDRetVal = objAccess.EAUpdate(UDServiceRequestAttributeID, "Attribute", UDWhereClause, UDAgentID, Udcriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

                'Clean-up the objects from memory
                objAccess = Nothing

                ' The same ID is stored again, and it is replaced below whenever a row is
                ' selected.
                Session.Remove("RecordLockIncidentAttributeID")
                Session.Add("RecordLockIncidentAttributeID", UDServiceRequestAttributeID)


                'Check for email notification
                objAccess = CreateObject("EasyAccess.biz")
                ' The result is kept in UDAuditRetVal but is not checked.
                UDAuditRetVal = objAccess.CheckNotificationCriteria(UDServiceRequestAttributeID, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)

                objAccess = Nothing

            End If
        End If

        'Determine whether to highlight the next record or first record based on information stored in Session.
        If Not IsNothing(Session("HighlightedServiceRequestAttributeID")) Then
            ' This session value is a row index, not an ID. The rows are still those of the
            ' previous bind, because BindData runs only at the end. With 5 rows, index 3 moves to
            ' 4 and index 4 wraps to 0.
            If Session("HighlightedServiceRequestAttributeID") < DataGrid1.Items.Count - 1 Then
                DataGrid1.SelectedIndex = Session("HighlightedServiceRequestAttributeID") + 1
                DataGrid1.SelectedItem.BackColor = System.Drawing.Color.LightSteelBlue
                DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
                Session.Remove("HighlightedServiceRequestAttributeID")
                'Assign a session variable to hold the current selected DataGrid Row Index
                Session.Add("HighlightedServiceRequestAttributeID", DataGrid1.SelectedIndex)
            Else
                DataGrid1.SelectedIndex = 0
                DataGrid1.SelectedItem.BackColor = System.Drawing.Color.LightSteelBlue
                DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
                Session.Remove("HighlightedServiceRequestAttributeID")
                'Assign a session variable to hold the current selected DataGrid Row Index
                Session.Add("HighlightedServiceRequestAttributeID", DataGrid1.SelectedIndex)
            End If
        End If

        'Update Session variables related to Highlighted Item
        If Not IsNothing(DataGrid1.SelectedItem) Then
            Session.Remove("RecordLockIncidentAttributeID")
            ' The next save targets the newly highlighted row's AttributeID from the hidden first
            ' column.
            Session.Add("RecordLockIncidentAttributeID", DataGrid1.SelectedItem.Cells(0).Text.ToString)
            SelectedAttributeID = DataGrid1.SelectedItem.Cells(0).Text.ToString
        End If

        ' START AUDITING AFTER CLICKING NEXT BUTTON

        If Session("Auditing") = "Enabled" Then

            ' An audit row is written only when the value differs from the value stored before the
            ' edit.
            If Session("ServiceRequestFieldBeforeValue") <> RequestFieldValue.Text Then

                'Audit ONLY Database Updates under the service request detail tab - ServiceRequest.aspx

                Dim auditcriteria(255) As Object

                ' ID is the service request ID, not the field's AttributeID.
                auditcriteria(0) = "ID = " & Session("RecordLockServiceRequestID")
                auditcriteria(1) = "AuditField = '" & Replace(RequestField.Text, "'", "''") & "'"
                auditcriteria(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                auditcriteria(3) = "Action = 'Modify'"
                If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then 'Note: PreDefinedServiceRequestType indicates which type of Servicerequest modulename we are dealing with
                    auditcriteria(4) = "EAModule = 'Incident'"
                Else 'Assume Request is a  Change Request
                    auditcriteria(4) = "EAModule = 'Change'"
                End If
                ' Uses the same unpadded date and time format as CreateDate.
                Dim dtNow As Date = Now
                auditcriteria(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
                auditcriteria(6) = "BeforeValue = '" & Replace(Session("ServiceRequestFieldBeforeValue"), "'", "''") & "'"

                auditcriteria(7) = "AfterValue = '" & Replace(RequestFieldValue.Text, "'", "''") & "'"


                'Instantiante the Data Access Layer Component and pass the BusObjPath Paramenter to specify which Object to instantiate
                objAccess = CreateObject("EasyAccess.biz")

                UDAuditRetVal = objAccess.EASave("Audit", "AuditID", auditcriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

                objAccess = Nothing
            End If

        End If
        ' END AUDITING PROCESSING AFTER CLICKING NEXT BUTTON


        BindData() 'Populate the DataGrid with the Requested Data
        ' The redirect makes the browser load the page with a fresh GET, so a refresh does not
        ' repeat the save.
        Response.Redirect("ServiceRequest.aspx") 'To avoid error issue with KeepSessionAlive in Masterpage.master
        Exit Sub
ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


End Class
