' Code-behind for the service request form. On a first load it fills the priority and state lists,
' clears the form and selects the request type held in session. It then loads a template, a stored
' request or the request being filled, depending on the session's request key. Rows come from the
' business COM object as ADODB recordsets, read through FieldValue, and SetListText writes stored
' values into drop-downs. Session keys carry the request ID, the template ID, the highlighted
' custom field and its before-value across the page's redirects.
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills the lists, then on a first load opens what the session names: a request template
    ''' picked on SelectServiceRequest (a negative ID: its fields and its custom fields are copied
    ''' into a new request), a request opened from the console or search (a positive ID), or, after
    ''' the page's own redirects (Next, Previous, a custom field picked), the request being filled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the session's Tracing flag is "False", any runtime error jumps to ErrorHandler at
        ' the end and the rest of the load is skipped; otherwise errors propagate to ASP.NET.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            ' Redirect with a single argument ends the response, so nothing below runs for an
            ' expired session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(Session("LCID")) = False Then
            ' A stored LCID of 0 leaves the session's culture unchanged.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If
        ' Contact logins, plain or LDAP, skip the StillLoggedIn check; every other login type must
        ' pass it.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
        ErrorMessage.Text = ""
        If Page.IsPostBack Then
            ' The custom-field grid builds its columns in code, so it is bound again for its events.
            BindData()
            Exit Sub
        End If

        ' These values are handed over in session by the calling page, and any of them may be
        ' Nothing on a plain first visit.
        Dim RequestKey As Object = Session("RecordLockServiceRequestIDTryAndGetLock")
        Dim RequestTypeText As Object = Session("RecordLockPreDefinedServiceRequestType")
        Dim Highlighted As Object = Session("HighlightedServiceRequestAttributeID")
        Dim AttributeKey As Object = Session("RecordLockIncidentAttributeID")
        Dim TemplateKey As Object = Session("PreDefinedServiceRequestID")
        ' A key set to request a lock takes precedence, and the last opened request is the
        ' fallback.
        If IsNothing(RequestKey) Then RequestKey = Session("RecordLockServiceRequestID")
        If IsNothing(RequestTypeText) Then RequestTypeText = "Incident Request"
        LoadLists()
        ' ClearIncident runs after LoadLists because it writes the first item of lists that
        ' LoadLists guarantees exist.
        ClearIncident()
        Session.Remove("RecordLockPreDefinedServiceRequestType")
        ' The type is stored again so later postbacks and redirects see it, including the
        ' "Incident Request" default.
        Session.Add("RecordLockPreDefinedServiceRequestType", RequestTypeText)
        ' The change handler is called directly, as if the user had picked the type; a type text
        ' not in the list leaves the selection and handler untouched.
        If Not IsNothing(RequestType.Items.FindByText(RequestTypeText)) Then
            RequestType.SelectedIndex = RequestType.Items.IndexOf(RequestType.Items.FindByText(RequestTypeText))
            RequestType_SelectedIndexChanged(RequestType, EventArgs.Empty)
        End If
        If Not IsNothing(TemplateKey) Then Session.Add("PreDefinedServiceRequestID", TemplateKey)

        ' The key's sign decides the case: negative is a template, positive is a stored request,
        ' and zero or a non-numeric key falls to the last branch.
        If IsNumeric(RequestKey) AndAlso CLng(RequestKey) < 0 Then
            ' A template: its fields fill the form, its custom fields become this user's new ones.
            LoadServiceRequest(RequestKey, RequestTypeText)
            ' LoadServiceRequest wrote the template's number here; clearing it leaves the form
            ' without a request number.
            IncidentID.Text = ""
            IncidentLabel.Text = ""
            Session.Remove("PreDefinedServiceRequestID")
            Session.Add("PreDefinedServiceRequestID", RequestKey)
            ' For example, "Change Request" gives the module "Change", which matches the EAModule
            ' of the Attribute rows.
            Dim EAModule As String = Replace(RequestTypeText, " Request", "")
            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            ClearDirtyData()  ' drops this user's unsaved custom fields (EAModuleID 0)
            ' Copies the template's custom fields in AttributeID order as rows with EAModuleID 0
            ' owned by this login; quotes in the login ID are doubled for the SQL literal.
            oBiz.EASQL("Insert into Attribute (EAModule, EAModuleID, AgentID, Attribute, AttributeValue, Submitter, CreateDate) select EAModule, 0, '" & Replace(Session("LoginID"), "'", "''") & "', Attribute, AttributeValue, '" & Replace(Session("LoginID"), "'", "''") & "', getdate() from Attribute where EAModule = '" & EAModule & "' and EAModuleID = " & CLng(RequestKey) & " order by AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
            ' Any highlighted field from an earlier visit is dropped, so the first copied field is
            ' selected.
            Highlighted = 0
        ElseIf IsNumeric(RequestKey) AndAlso CLng(RequestKey) > 0 Then
            LoadServiceRequest(RequestKey, RequestTypeText)
            Session.Remove("RecordLockServiceRequestID")
            ' Both lock keys now hold the ID as a Long, so a later load with no handover reopens
            ' this request.
            Session.Add("RecordLockServiceRequestID", CLng(RequestKey))
            Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
            Session.Add("RecordLockServiceRequestIDTryAndGetLock", CLng(RequestKey))
            SaveIncident.Text = Application.Item(Session("Language") & " Modify Request")
            CopyToNew.Enabled = True
            PrintIncident.Enabled = True
            ' Runs after the stored values are loaded, so whatever it restores is applied on top
            ' of them.
            RestoreDirtyData()
        Else
            RestoreDirtyData()
        End If

        SetLoginView()
        BindData()
        If DataGrid1.Items.Count > 0 Then
            ' The custom field in hand: the one picked, else the first.
            If Not IsNumeric(Highlighted) Then Highlighted = 0
            ' An out-of-range index, such as 5 when only 3 rows remain, falls back to row 0.
            If Highlighted > DataGrid1.Items.Count - 1 Then Highlighted = 0
            DataGrid1.SelectedIndex = Highlighted
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.LightSteelBlue
            Session.Remove("HighlightedServiceRequestAttributeID")
            Session.Add("HighlightedServiceRequestAttributeID", Highlighted)
            ' The row's data key becomes the custom field being edited, kept under its lock key.
            AttributeKey = DataGrid1.DataKeys(Highlighted)
            Session.Remove("RecordLockIncidentAttributeID")
            Session.Add("RecordLockIncidentAttributeID", AttributeKey)
            ' Column 1 holds the field name as a LinkButton, whose text is stored HTML-encoded.
            RequestField.Text = System.Web.HttpUtility.HtmlDecode(CType(DataGrid1.SelectedItem.Cells(1).Controls(0), LinkButton).Text)
            ' An empty cell renders as &nbsp;, which decodes to U+00A0; removing it shows an empty
            ' value instead.
            RequestFieldValue.Text = Replace(System.Web.HttpUtility.HtmlDecode(DataGrid1.SelectedItem.Cells(2).Text), ChrW(160), "")
            Session.Remove("ServiceRequestFieldBeforeValue")
            ' The shown value is kept in session as the value before any edit.
            Session.Add("ServiceRequestFieldBeforeValue", RequestFieldValue.Text)
            RequestFieldDescriptionLabel.Text = RequestField.Text
            RequestFieldValue.Enabled = True
            RequestFieldValueLabel.Enabled = True
            RequestFieldDescriptionLabel.Enabled = True
            RequestFieldHeaderLabel.Enabled = True
            NextButton.Enabled = True
            PreviousButton.Enabled = True
            SaveAttributeButton.Enabled = True
        End If
        FinishRequest.Enabled = True
        LoadToolTip()
        ' Translation runs last, so it covers labels and button texts set above.
        If Session("Language") <> "English" Then Translate()
' Normal flow also reaches this label and simply ends the load.
ErrorHandler:
    End Sub

    ''' <summary>The lists ClearIncident does not fill: priorities and states.</summary>
    Private Sub LoadLists()
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        Dim RS As ADODB.Recordset
        Priority.Items.Clear()
        ' The blank first item is the list's empty choice.
        Priority.Items.Add(" ")
        RS = oBiz.getPriorityList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Do Until RS.EOF
            Priority.Items.Add(New ListItem(RS.Fields("PriorityID").Value & " - " & RS.Fields("PriorityValue").Value, RS.Fields("PriorityID").Value))
            RS.MoveNext()
        Loop
        RS.Close()
        ' Pads the list to four items; with only the blank item it gains "1", "2" and "3".
        While Priority.Items.Count < 4
            Priority.Items.Add(New ListItem(CStr(Priority.Items.Count), CStr(Priority.Items.Count)))
        End While
        State.Items.Clear()
        State.Items.Add(" ")
        RS = oBiz.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        Do Until RS.EOF
            ' Null state names are skipped rather than added as empty items.
            If Not IsDBNull(RS.Fields(0).Value) Then State.Items.Add(CStr(RS.Fields(0).Value))
            RS.MoveNext()
        Loop
        RS.Close()
        ' ClearIncident writes the first item of these lists.
        For Each List As ListControl In New ListControl() {ContactID, CauseType, CompanyDropDownList, SLA}
            ' Each of these lists is given an item 0 even when nothing filled it.
            If List.Items.Count < 1 Then List.Items.Add(" ")
        Next
        oBiz = Nothing
    End Sub

    ''' <summary>Shows a stored request (or template) of the given type in the form.</summary>
    Private Sub LoadServiceRequest(ByVal ID As Object, ByVal RequestTypeText As String)
        Dim Table As String = Replace(RequestTypeText, " Request", "")
        ' Any other type, such as "Incident Request" or an unknown one, reads the Incident table.
        If Table <> "Change" And Table <> "Requisition" Then Table = "Incident"
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        ' The filter is built as, for example, "ChangeID = 42"; CLng keeps the ID numeric.
        Dim RS As ADODB.Recordset = oBiz.EAGet(Table, "*", Table & "ID = " & CLng(ID), 1, Table & "ID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
        ' With no matching row, the form stays as ClearIncident left it.
        If RS.EOF Then
            RS.Close()
            Exit Sub
        End If
        IncidentID.Text = CLng(ID)
        IncidentLabel.Text = Application.Item(Session("Language") & " Request") & " " & CLng(ID)
        Summary.Text = FieldValue(RS, "Summary")
        SetListText(Status, FieldValue(RS, "Status"))
        If FieldValue(RS, "Priority") <> "" Then
            Dim Item As ListItem = Priority.Items.FindByValue(FieldValue(RS, "Priority"))
            If Not IsNothing(Item) Then Priority.SelectedIndex = Priority.Items.IndexOf(Item)
        End If
        ' Change rows name several columns differently, so IIf picks the column name for each
        ' table.
        SetListText(SLA, FieldValue(RS, IIf(Table = "Change", "SLA", "SLAName")))
        SetListText(Product, FieldValue(RS, "Product"))
        SetListText(Version, FieldValue(RS, "Version"))
        SetListText(Platform, FieldValue(RS, "Platform"))
        SetListText(Database, FieldValue(RS, "DB"))
        SetListText(AssignedToGroup, FieldValue(RS, "AssignedToGroup"))
        SetListText(AssignedTo, FieldValue(RS, "AssignedTo"))
        If CLng(ID) > 0 Then
            ' A request's own requester; a template keeps the user's.
            If FieldValue(RS, "ContactID") <> "" Then
                ' The requester ID replaces item 0 of the list rather than being looked up among
                ' its items.
                ContactID.Items(0).Text = FieldValue(RS, "ContactID")
                ContactID.Items(0).Value = FieldValue(RS, "ContactID")
                ContactID.SelectedIndex = 0
            End If
            FirstName.Text = FieldValue(RS, "FirstName")
            LastName.Text = FieldValue(RS, "LastName")
            Phone.Text = FieldValue(RS, IIf(Table = "Change", "Phone", "ContactPhone"))
            EMail.Text = FieldValue(RS, IIf(Table = "Change", "EMail", "ContactEMail"))
            Address.Text = FieldValue(RS, "Address")
            City.Text = FieldValue(RS, "City")
            Zip.Text = FieldValue(RS, IIf(Table = "Change", "ZipCode", "Zip"))
            SetListText(State, FieldValue(RS, "State"))
            SetListText(CompanyDropDownList, FieldValue(RS, IIf(Table = "Change", "Company", "CompanyName")))
            StartDate.Text = FieldValue(RS, IIf(Table = "Change", "PlannedStartDate", "StartDate"))
            Resolution.Text = FieldValue(RS, IIf(Table = "Change", "CompletionType", "ResolutionSummary"))
            ResolutionDate.Text = FieldValue(RS, IIf(Table = "Change", "PlannedEndDate", "ResolutionDate"))
            Submitter.Text = FieldValue(RS, "Submitter")
        End If
        RS.Close()
    End Sub

    ''' <summary>
    ''' Returns the trimmed text of a column, or "" when the value is null; On Error Resume Next
    ''' keeps read errors from reaching the caller.
    ''' </summary>
    Private Shared Function FieldValue(ByVal RS As ADODB.Recordset, ByVal Name As String) As String
        On Error Resume Next
        FieldValue = ""
        If Not IsDBNull(RS.Fields(Name).Value) Then FieldValue = Trim(CStr(RS.Fields(Name).Value))
    End Function

    ' Shows a stored value as the list's first (selected) item, the way the page's other loads do.
    Private Shared Sub SetListText(ByVal List As ListControl, ByVal Value As String)
        ' An empty value leaves the list's current selection as it is.
        If Value = "" Then Exit Sub
        If List.Items.Count < 1 Then List.Items.Add(" ")
        List.SelectedIndex = 0
        ' Item 0's text and value are overwritten, so whatever that item held before is replaced.
        List.Items(0).Text = Value
        List.Items(0).Value = Value
    End Sub

End Class
