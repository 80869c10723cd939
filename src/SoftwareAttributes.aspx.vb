Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class SoftwareAttributes
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs only the designer's empty InitializeComponent; all real setup for the page happens in
    ''' Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Runs the access checks first (login type, session timeout, permission, stored login status)
    ''' and only then does data work: one-time captions, filling the predefined list, restoring
    ''' unsaved input, loading a clicked record, setting the grid filter, and binding the grid with
    ''' its remembered page and highlight. Response.Redirect ends the request, so a failed check
    ''' stops everything after it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are diverted to L0 only when the session's Tracing value is exactly "False"; any
        ' other value, including a missing one, lets runtime errors surface. Almost every method
        ' below opens with this same guard, and reaching L0 just ends the method quietly.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Contact logins, plain or LDAP, are sent back to their console, so this page only serves
        ' agent logins.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Handlers show messages by writing a client-side MsgBox script into this label, so
        ' clearing it on each request makes a message appear only in the response that produced
        ' it.
        ErrorMessage.Text = ""

        'Check to see if the user was logged out due to inactivity
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value means the session expired; the query flag lets the login
            ' page say so.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check to make sure the current user has permission to view this page, redirect if not
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            ' If CheckPermissions fails with tracing off, its result stays False, so the user also
            ' lands here.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' StillLoggedIn returns False when no status row is found, when the status marks the user
        ' logged out, or when it errors with tracing off, and each of these sends the user to log
        ' in again.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If


        'Load tooltips
        If Not Page.IsPostBack Then
            ' Tooltips and translated captions are set only on the first request and rely on the
            ' controls to carry them across postbacks.
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Translate replaces control captions with Application strings for the session
            ' language.
            Call Translate()
        End If

        If Not IsNothing(Session("CurrentSoftware")) Then
            ' Application holds phrases keyed by language name, a space and the English phrase,
            ' e.g. Language "Spanish" reads "Spanish Attributes for Software"; the current
            ' software's name is then appended.
            SoftwareAttributeLabel.Text = Application.Item(Session("Language") & " Attributes for Software") & " " & Session("CurrentSoftware")
        Else
            SoftwareAttributeLabel.Text = Application.Item(Session("Language") & " Software Attributes")
        End If
        Dim strID As String
        ' strID is the ID of the software record being edited, or empty when none is locked; it is
        ' spliced unquoted into the filters below, so it is expected to be numeric.
        If Not IsNothing(Session("RecordlockSoftwareID")) Then
            strID = Session("RecordlockSoftwareID")
        Else : strID = ""
        End If

        Call SetLoginView()

        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass


        ' The predefined-attribute list is filled only while it is empty, so the query is not
        ' repeated once the list holds items. Index 0 is a blank " " entry standing for no
        ' selection, and the handlers recognise it by trimming its value.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")

            Dim obj As Object = CreateObject("EasyAccess.biz")

            ' Gets the distinct attribute names from PreDefinedAttribute rows of the Asset module,
            ' sorted by name.
            objRs = CType(obj.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Asset' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not objRs.EOF Then
                objRs.MoveFirst()
                While Not objRs.EOF
                    ' Text and value are both the attribute name;
                    ' AttributesList_SelectedIndexChanged later uses the value to fetch that
                    ' name's predefined values.
                    AttributesList.Items.Add(New ListItem(CType(objRs.Fields("AttributeName").Value, String), CType(objRs.Fields("AttributeName").Value, String)))
                    objRs.MoveNext()
                End While
            End If

            objRs.Close()
            ' Setting the late-bound COM reference to Nothing releases it, and the same pattern
            ' follows each CreateObject call in this class.
            obj = Nothing 'clean up the TestObject
        End If

        ' Clear_Info and RestoreDirtyData write to Items(0) and SaveDirtyData reads SelectedItem,
        ' so the values list must always hold at least this placeholder.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        'If the page is not a postback, load the data from the session. This maintains any data that the user
        'may have entered into text boxes.
        If Not Page.IsPostBack Then
            ' Unsaved input is restored only on a fresh request and only when it was saved for
            ' this same software record, because SaveDirtyData stores RecordLockSoftwareID as
            ' SoftwareID; input typed for another record is not restored here.
            If Not IsNothing(Session("SoftwareID")) And Session("SoftwareID") = strID Then
                Call RestoreDirtyData()
            End If
        End If

        Call SetLoginView()


        ' Set by DataGrid1_Click or SaveAttribute_Click just before they redirect back here; on a
        ' non-postback request its presence means that attribute should be loaded into the edit
        ' fields.
        Dim sAttributeID As Object = Session("RecordLockSoftwareAttributeID")

        If Not sAttributeID Is Nothing And Not Page.IsPostBack Then
            Dim obj As Object = CreateObject("EasyAccess.biz")
            ' The filter pins the row to the current software and the chosen attribute, e.g. strID
            ' "12" and ID "40" give "EAModule = 'Software' AND EAModuleID = 12 AND AttributeID =
            ' 40".
            objRs = CType(obj.EAget("Attribute", "*", "EAModule = 'Software' AND EAModuleID = " & strID & " AND AttributeID = " & sAttributeID, 99999, "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

            If Not objRs.EOF Then
                ' Each column is copied only when it is not DBNull, so a null leaves the control's
                ' existing text. Placing the key in DBID is what later makes SaveAttribute_Click
                ' update instead of insert.
                If Not IsDBNull(objRs.Fields("Attribute").Value) Then Attribute.Text = CType(objRs.Fields("Attribute").Value, String)
                If Not IsDBNull(objRs.Fields("AttributeValue").Value) Then AttributeValue.Text = CType(objRs.Fields("AttributeValue").Value, String)
                If Not IsDBNull(objRs.Fields("AttributeID").Value) Then DBID.Text = CType(objRs.Fields("AttributeID").Value, String)
                If Not IsDBNull(objRs.Fields("CreateDate").Value) Then SubmitDate.Text = CType(objRs.Fields("CreateDate").Value, String)
                If Not IsDBNull(objRs.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = CType(objRs.Fields("LastModifiedBy").Value, String)
                If Not IsDBNull(objRs.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = CType(objRs.Fields("LastModifiedDate").Value, String)
                If Not IsDBNull(objRs.Fields("Submitter").Value) Then Submitter.Text = CType(objRs.Fields("Submitter").Value, String)


                ' The caption changes to Modify to show that an existing record is loaded; the
                ' click still goes to SaveAttribute_Click, which picks update or insert from DBID.
                SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            End If
            objRs.Close()
            obj = Nothing 'clean up the TestObject
        End If

        ' The first fresh visit in a session seeds the grid filter and sets AttributeInitialLoad,
        ' so this seeding is not repeated on later visits.
        If Not Page.IsPostBack And IsNothing(Session("AttributeInitialLoad")) Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Software' AND EAModuleID = " & strID)
            Session.Add("AttributeInitialLoad", True)
        End If
        ' While a software record is locked, the filter is reset to all of its attributes on every
        ' request. A filter stored by Search_Click therefore applies only to the BindData in that
        ' same postback and is replaced on the next request.
        If Not Trim(strID).Length = 0 Then
            'Set default search criteria
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Software' AND EAModuleID = " & strID)
        End If
        ' Restores the page chosen in DataGrid1_Paged; it must be set before BindData so the right
        ' slice of rows is rendered.
        If Not IsNothing(Session("SoftwareAttributesPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("SoftwareAttributesPageIndex")
        End If
        Call BindData()
        ' The stored value is the row's position on the current page, set by DataGrid1_Click, not
        ' an attribute ID; it is applied after BindData because SelectedItem only exists once rows
        ' are bound.
        If Not IsNothing(Session("HighlightedSoftwareAttributeID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedSoftwareAttributeID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

L0:
    End Sub

    ''' <summary>
    ''' Saves the form input first so it can be restored on return, then goes to the incident
    ''' recorded in the session.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        Call SaveDirtyData()
        Response.Redirect("Incident.aspx?IncidentID=" & Session("RecordLockIncidentID"))
L0:
    End Sub
    ''' <summary>
    ''' Each caption is looked up as the session language, a space and the English phrase. Page_Load
    ''' calls this only for non-English sessions on the first request. A key missing from
    ''' Application yields Nothing, which leaves the control with an empty caption.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Software.Text = Application.Item(Session("Language") & " Software")
        Components.Text = Application.Item(Session("Language") & " Licenses")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        ' Page_Load sets SoftwareAttributeLabel again right after Translate returns, so this value
        ' is replaced by the Attributes-for-Software phrase.
        SoftwareAttributeLabel.Text = Application.Item(Session("Language") & " Software Attribute")
        SelectPreDefinedAttributeLabel.Text = Application.Item(Session("Language") & " Select PreDefined Attributes")
        Label5.Text = Application.Item(Session("Language") & " Attribute")
        Label3.Text = Application.Item(Session("Language") & " Attribute Value")
        Label4.Text = Application.Item(Session("Language") & " Create New Attribute")
        Label6.Text = Application.Item(Session("Language") & " Attribute")
        ClearAttributes.Text = Application.Item(Session("Language") & " Clear")
        Label2.Text = Application.Item(Session("Language") & " Attribute Value")
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SoftwareConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewSoftware.Text = Application.Item(Session("Language") & " Create New Software")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub
    ''' <summary>
    ''' Asks the business object for the server's clock; if that fails with tracing off, the
    ''' function returns the default Date value.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim obj As Object = CreateObject("EasyAccess.biz")
        GetServerTime = obj.GetServerTime
        obj = Nothing
L0:
    End Function

    ''' <summary>
    ''' The navigation handlers in this class mostly share one shape: SaveDirtyData keeps the
    ''' unsaved input in the session, then the redirect ends the request.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
L0:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareSearch.aspx")
L0:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
L0:
    End Sub
    ''' <summary>
    ''' Page_Load has already bound the grid once in this postback; this binds again with the new
    ''' page. The index is saved so later requests restore it, and the highlight is dropped because
    ''' it is a row position that would mark a different row on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SoftwareAttributesPageIndex")
        Session.Add("SoftwareAttributesPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedSoftwareAttributeID")
        Call BindData()

L0:
    End Sub
    ''' <summary>
    ''' Acts only on the command named AttributeID_Click, which the button column built in BindData
    ''' raises for a clicked attribute ID.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If e.CommandName = "AttributeID_Click" Then
            ' DataKeys maps the clicked row's position on the page to its key value, which is the
            ' attribute's ID.
            Dim intAttributeID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedSoftwareAttributeID")
            Session.Add("HighlightedSoftwareAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockSoftwareAttributeID")
            Session.Add("RecordLockSoftwareAttributeID", intAttributeID)

            ' Redirecting to this page gives a fresh non-postback load, which is what makes
            ' Page_Load read RecordLockSoftwareAttributeID and fill the edit fields.
            Response.Redirect("SoftwareAttributes.aspx")
        End If
L0:
    End Sub

    ''' <summary>
    ''' For LDAP logins the agent ID is replaced by the login type itself, so permissions are looked
    ''' up per LDAP login type rather than per user. The business object gives the answer, and any
    ''' error with tracing off returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim obj As Object = CreateObject("EasyAccess.biz")
        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        obj = Nothing 'clean up the TestObject

L0:
    End Function

    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Doubling apostrophes lets the ID sit inside a quoted SQL literal, e.g. ab'c becomes
        ' ab''c.
        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim objRs As ADODB.Recordset

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Look up the user's login status
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim obj As Object = CreateObject("EasyAccess.biz")
        ' The Agents table is checked first, matching on the agent ID and reading only the Status
        ' column.
        objRs = CType(obj.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
        ' With no agent row, the ID is looked up among LDAP logins instead.
        If objRs.EOF Then
            StillLoggedIn = False
            objRs.Close()
            obj = Nothing 'clean up the TestObject

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'now if the AgentID string is not in the Agents table, we need to check to see if it is an LDAP login ID (Active Directory or eDir)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            obj = CreateObject("EasyAccess.biz")
            objRs = CType(obj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If objRs.EOF Then
                StillLoggedIn = False
            Else
                ' In this LDAP branch a null status counts as logged in, and only the exact text
                ' "Logged Out" counts as logged out.
                If Not IsDBNull(objRs.Fields("Status").Value) AndAlso objRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else

            ' For agents a null status or "Logged Out" means logged out, and any other value means
            ' logged in.
            objRs.MoveFirst()
            If IsDBNull(objRs.Fields("Status").Value) Then
                StillLoggedIn = False

            ElseIf objRs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If

        End If
        ' Closes whichever recordset was assigned last: the agent lookup, or the LDAP lookup when
        ' the agent row was missing.
        objRs.Close()
        obj = Nothing 'clean up the TestObject
L0:
    End Function

    ''' <summary>
    ''' Choosing a named attribute copies it into the Attribute box and reloads ValuesList with that
    ''' attribute's predefined values. Choosing the blank entry empties the edit fields and detaches
    ''' the form from any loaded record.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Check to see if the user was logged out due to inactivity
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Initialize my objects
        Dim obj As Object
        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass

        ' The placeholder's value " " trims to empty, so it takes the Else branch; VB's And
        ' evaluates both sides.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then 'Common error - Trying to access a method on a NULL object
            Dim value As Object
            Dim text As Object


            value = AttributesList.SelectedItem.Value
            text = AttributesList.SelectedItem.Text

            Attribute.Text = Trim(text)
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")

            'Load the predefined values for the selected attribute
            obj = CreateObject("EasyAccess.biz")
            ' Apostrophes in the name are doubled for the SQL literal, and the values come back
            ' sorted by value text.
            objRs = CType(obj.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Asset' AND AttributeName = '" & Replace(Trim(value), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

            If Not objRs.EOF Then
                While Not objRs.EOF
                    ' Text is the predefined value and value is its PreDefinedAttributeID, so
                    ' ValuesList items carry keys, not names.
                    ValuesList.Items.Add(New ListItem(CType(objRs.Fields("AttributeValue").Value, String), CType(objRs.Fields("PreDefinedAttributeID").Value, String)))
                    objRs.MoveNext()
                End While

            End If
            objRs.Close()
            obj = Nothing
            ' The old value belonged to the previously chosen attribute, so it is cleared and the
            ' caption goes back to Save.
            AttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            ' Emptying DBID detaches the form from the loaded record, so the next save inserts
            ' instead of updating.
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
L0:
    End Sub
    ''' <summary>
    ''' Copies the chosen predefined value's text into AttributeValue. The blank placeholder has a
    ''' blank value and takes the Else branch, which also empties DBID, so the next save creates a
    ''' new record.
    ''' </summary>
    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Check to see if the user was logged out due to inactivity
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not IsNothing(ValuesList.SelectedItem.Text) And Not Trim(ValuesList.SelectedItem.Value).Length = 0 Then 'Common error - Trying to access a method on a NULL object

            AttributeValue.Text = ValuesList.SelectedItem.Text
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            DBID.Text = ""
            AttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        End If
L0:
    End Sub
    ''' <summary>
    ''' Drops the saved session input first so Page_Load cannot restore it, then Clear_Info resets
    ''' the controls and redirects back to this page.
    ''' </summary>
    Private Sub ClearAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Call ClearDirtyData()

        'Unset all the Asset Information
        Call Clear_Info()

        'Reset the Datagrid and bind
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
L0:
    End Sub
    ''' <summary>
    ''' Blanks index 0 of both lists and selects it; this is the same slot RestoreDirtyData writes
    ''' into. It also puts the buttons back in their idle state and the grid back on page 0, then
    ''' reloads the page, which ends the request.
    ''' </summary>
    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Clear the search criteria
        DBID.Text = ""
        AttributesList.Items.Item(0).Text = ""
        AttributesList.Items.Item(0).Value = ""
        AttributesList.SelectedIndex = 0
        ValuesList.Items.Item(0).Text = ""
        ValuesList.Items.Item(0).Value = ""
        ValuesList.SelectedIndex = 0
        Attribute.Text = ""
        AttributeValue.Text = ""
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        DeleteAttribute.Enabled = False
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        No.Enabled = False
        Yes.Enabled = False
        Session.Remove("HighlightedSoftwareAttributeID")
        Session.Remove("SoftwareAttributesPageIndex")
        ' Page 0 is stored rather than removed, so Page_Load restores the first page explicitly.
        Session.Add("SoftwareAttributesPageIndex", 0)
        SaveAttribute.Enabled = True


        Response.Redirect("SoftwareAttributes.aspx")
L0:
    End Sub
    ''' <summary>
    ''' Only English tooltips are set; in other languages the controls keep whatever tooltips they
    ''' already have.
    ''' </summary>
    Sub LoadToolTips()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Only load tooltips for the English language
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click Here to search Softwares"
            Software.ToolTip = "Click Here to Create/View Softwares"
            Components.ToolTip = "Click Here to View Components for this Software"
            Attributes.ToolTip = "Click Here to Create/View Attributes for this Software"
            Finances.ToolTip = "Click Here to View Finances for this Software"
            Schedule.ToolTip = "Click Here to View Schedule for this Software"
            Associations.ToolTip = "Click Here to Create/View Software Associations"
            Attachments.ToolTip = "Click Here to Add/View  Software Attachments"
            Audit.ToolTip = "Click Here to View Audit Softwares"
            Attribute.ToolTip = "Enter in an Attribute"
            AttributeValue.ToolTip = "Enter in an Attribute Value"
            SaveAttribute.ToolTip = "Click here to save the Attribute"
            ClearAttributes.ToolTip = "Click here to clear the Attribute"
            DeleteAttribute.ToolTip = "Click here to delete the Attribute"
        End If
L0:
    End Sub
    ''' <summary>
    ''' Builds the filter, fetches the attribute rows and copies the ADO recordset into a DataSet
    ''' through OleDbDataAdapter.Fill. It then rebuilds the grid's columns, binds the first table,
    ''' and writes the page and range labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass

        Dim criteria As String


        'Normal Searching Criteria
        criteria = "EAModule = 'Software' AND EAModuleID = " & Session("RecordLockSoftwareID")
        ' The stored filter is used only when a software record is also locked; otherwise the
        ' default filter built from RecordLockSoftwareID is used.
        If Not IsNothing(Session("AttributeSearchCriteria")) And Not IsNothing(Session("RecordLockSoftwareID")) Then criteria = Session("AttributeSearchCriteria")

        'Open the recordset with the query
        Dim obj As Object = CreateObject("EasyAccess.biz")

        ' Rows are sorted by attribute name; the recordset's RecordCount becomes the total shown
        ' in the range label.
        objRs = CType(obj.EAGet("Attribute", "*", criteria, 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
        'Get the total # of records for future use
        Dim count = objRs.RecordCount

        'Create our Data Objects
        Dim objAdapter As New OleDbDataAdapter()
        Dim objDataSet As New DataSet

        'Fill our dataset with the recordset
        objAdapter.Fill(objDataSet, objRs, "Results")

        ' Columns are cleared and rebuilt on every bind, so binding twice in one request
        ' (Page_Load, then a handler) never stacks duplicate columns.
        DataGrid1.Columns.Clear()
        'Create the necessary columns for the datagrid
        Dim viewColumn As New ButtonColumn
        ' This button column shows AttributeID; clicking it raises the AttributeID_Click command
        ' that DataGrid1_Click handles.
        viewColumn.HeaderText = Application.Item(Session("Language") & " Attribute_ID")
        viewColumn.DataTextField = "AttributeID"
        viewColumn.CommandName = "AttributeID_Click"
        viewColumn.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(viewColumn)

        Dim column5 As New BoundColumn()
        column5.HeaderText = Application.Item(Session("Language") & " Attribute")
        column5.DataField = "Attribute"
        DataGrid1.Columns.Add(column5)

        Dim column3 As New BoundColumn()
        column3.HeaderText = Application.Item(Session("Language") & " Attribute Value")
        column3.DataField = "AttributeValue"
        DataGrid1.Columns.Add(column3)

        ' With fewer than 10 rows everything fits on one page, given the ten-rows-a-page
        ' arithmetic below, so a stale page index from the session is reset to 0.
        If count < 10 Then DataGrid1.CurrentPageIndex = 0

        'Update the current page
        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()

        'Update the label
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            ' CurrentPageIndex is zero-based, hence the +1: index 2 of 5 pages reads "Viewing Page
            ' 3 Of 5".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount

            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True

            Dim intLastRecord As Integer
            Dim intFirstRecord As Integer
            ' The range math assumes ten rows a page: index 2 gives (2+1)*10-9 = 21, and with 7
            ' rows on that page the last is 21+7-1 = 27, so it shows "Displaying 21-27 Of" the
            ' total.
            intFirstRecord = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            intLastRecord = intFirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & intFirstRecord & "-" & intLastRecord & " " & Application.Item(Session("Language") & " Of") & " " & count
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        objAdapter.Dispose()
        obj = Nothing 'clean up the TestObject
L0:
    End Sub

    ''' <summary>
    ''' Validates the input, saves it to the session and builds "Column = value" assignments. It
    ''' inserts when DBID is empty and otherwise updates the row whose key is in DBID. It then
    ''' stores the row as the locked attribute and reloads the page so Page_Load shows it.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        'This function and the next function do almost the same thing - The only difference is the save function will create new records and
        'the modify function just modifies a record.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim strLogin As String

        'Do validation
        If IsNothing(AttributesList.SelectedItem) And Trim(Attribute.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNothing(AttributesList.SelectedItem) Then
            ' An attribute counts as given when either the selected list entry or the Attribute
            ' box is non-blank; the placeholder together with an empty box fails.
            If Trim(AttributesList.SelectedItem.Text) = "" And Trim(Attribute.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If IsNothing(ValuesList.SelectedItem) And Trim(AttributeValue.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute Value.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNothing(ValuesList.SelectedItem) Then
            ' The value follows the same rule: either the selected value entry or the
            ' AttributeValue box must be non-blank.
            If Trim(ValuesList.SelectedItem.Text) = "" And Trim(AttributeValue.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute Value.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Input is saved to the session before any database work, so the form can be restored if
        ' the save stops early.
        Call SaveDirtyData()


        ' Dim without As gives 256 Object slots. Only indexes 0 to 8 are ever filled here, and the
        ' Submitter and LastModifiedBy slots stay Nothing when LoginID is blank.
        Dim strFields(255) 'this is arbitrary but I don't know how many fields I will need ahead of time
        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass
        Dim blnNotificationResult As Boolean
        Dim sngDBID As Long

        If Trim(Attribute.Text).Length <> 0 Then
            ' Blank input is stored as an empty string, not NULL, and apostrophes are doubled for
            ' the literal.
            strFields(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else : strFields(0) = "Attribute = ''"
        End If
        If Trim(AttributeValue.Text).Length <> 0 Then
            strFields(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else : strFields(1) = "AttributeValue = ''"
        End If
        strFields(2) = "EAModule = 'Software'"
        ' EAModuleID ties the attribute to the locked software record; the ID is inserted
        ' unquoted.
        strFields(3) = "EAModuleID = " & Session("RecordLockSoftwareID")
        strFields(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"


        If DBID.Text = "" Then
            Dim obj As Object = CreateObject("EasyAccess.biz")
            ' The duplicate check runs only for inserts. Any existing row on this software whose
            ' name equals the trimmed Attribute text blocks the save.
            objRs = CType(obj.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' and EAModule = 'Software' and EAModuleID = " & Session("RecordlockSoftwareID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

            Dim iRecCount = objRs.RecordCount

            If iRecCount > 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Attribute already exists. Please specify a unique Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                objRs.Close()
                Exit Sub
            Else


                objRs.Close()
                obj = Nothing 'clean up the TestObject

                If DBID.Text = "" Then
                    If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                        Dim CreateDate As String = ""
                        Dim dtNow As Date = Date.Now
                        ' The timestamp comes from the web server's clock and is built from its
                        ' parts without zero padding, so 9:07:04 is written as 9:7:4.
                        CreateDate = (Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow))
                        strFields(5) = "CreateDate = '" & Trim(CreateDate) & "'"
                    Else : strFields(5) = "CreateDate = NULL"
                    End If
                End If
                'Check for LastModifiedDate
                If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                    Dim LastModifiedDate As String = ""
                    Dim dtNow As Date = Date.Now
                    LastModifiedDate = (Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow))
                    strFields(6) = "LastModifiedDate = '" & Trim(LastModifiedDate) & "'"
                Else : strFields(6) = "LastModifiedDate = NULL"
                End If
                'Check Submitter
                If DBID.Text = "" Then
                    ' Submitter and CreateDate are set only on insert.
                    If Not Trim(Session("LoginID")).Length = 0 Then
                        strFields(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                    End If
                End If
                'Check Last Modified By
                If Not Trim(Session("LoginID")).Length = 0 Then
                    strFields(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If


                obj = CreateObject("EasyAccess.biz")
                ' The business object receives the table, its key column name and the assignments,
                ' and its return value is used as the new row's key in DBID.
                sngDBID = CType(obj.EASave("Attribute", "AttributeID", strFields, Session("LoginType"), Session("LoginID"), Session.SessionID), Long)
                obj = Nothing 'clean up the TestObject

                'Update the DBID TextBox
                DBID.Text = sngDBID

                'Check to see if the persons that are receiving e-mail notifications are receiving them for this note.
                Dim strLoginID As String
                strLoginID = Session("LoginID")

                obj = CreateObject("EasyAccess.biz")
                'This function will call other functions within the dll that will perform searches according to the template - It will then send messages if certain criteria are met.
                blnNotificationResult = CType(obj.CheckNotificationCriteria(DBID.Text, strLoginID, "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID), Boolean)
                obj = Nothing
            End If
        Else
            ' Update path: the row is addressed by its key, and CLng needs DBID to hold a number.
            ' Slots 5 to 8 are never filled on this path, so creation, submitter and modification
            ' columns are not among the updated fields.
            Dim strCriteria As String = "AttributeID = " & DBID.Text

            strLogin = Session("LoginID")
            Dim lngAttributeID As Long = CLng(DBID.Text)

            Dim obj As Object = CreateObject("EasyAccess.biz")
            sngDBID = CType(obj.EAUpdate(lngAttributeID, "Attribute", strCriteria, strLogin, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID), Long)
            obj = Nothing 'clean up the TestObject

        End If

        SaveAttribute.Text = Application.Item(Session("Language") & " Modify")

        Call BindData()

        ' Storing the key as the locked attribute makes Page_Load reload this row after the
        ' redirect.
        Session.Remove("RecordLockSoftwareAttributeID")
        Session.Add("RecordLockSoftwareAttributeID", DBID.Text)
        Session.Remove("RecordLockSoftwareAttributeIDTryAndGetLock")
        Session.Add("RecordLockSoftwareAttributeIDTryAndGetLock", DBID.Text)

        Response.Redirect("Softwareattributes.aspx")
L0:
    End Sub
    ''' <summary>
    ''' Has no Handles clause in this class. It validates the input, builds assignment fields,
    ''' rebuilds AttributesList from stored Attribute rows, empties the edit fields, resets the
    ''' filter to the locked software and rebinds the grid.
    ''' </summary>
    Private Sub ModifyAttribute_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim strFields(255) 'this is arbitrary but I don't know how many fields I will need ahead of time
        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass
        Dim strLogin As String
        Dim sngDBID As Long
        Dim obj As Object

        If Trim(Attribute.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">alert(""Please Either Select Or Enter an Attribute."")</script>")
            Exit Sub
        ElseIf Trim(AttributeValue.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">alert(""A Value must be associated with the Attribute."")</script>")
            Exit Sub
        ElseIf Trim(AttributeValue.Text) = ValuesList.SelectedItem.Text And Trim(Attribute.Text) = Trim(AttributesList.SelectedItem.Text) Then
            Response.Write("<script language=""vbscript"">alert(""This Record Already Exists"")</script>")
            Exit Sub
        End If
        'If one of the options is selected, they are modifying an existing record
        If Trim(Attribute.Text).Length <> 0 Then
            strFields(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            Response.Write("<script language=""vbscript"">alert(""Please Either Select Or Enter an Attribute."")</script>")
            Exit Sub
        End If
        If Trim(AttributeValue.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">alert(""Please Select an Attribute Value to Modify"")</script>")
            Exit Sub
        Else : strFields(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        End If
        strFields(2) = "EAModule = 'Software'"
        strFields(3) = "EAModuleID = " & Session("RecordlockSoftwareID")

        'Load a string array based on the data in each textbox

        If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
            Dim LastModifiedDate As String = ""
            Dim dtNow As Date = Date.Now
            LastModifiedDate = (Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow))
            strFields(4) = "LastModifiedDate = '" & Trim(LastModifiedDate) & "'"
        Else : strFields(4) = "LastModifiedDate = NULL"
        End If
        'Check Last Modified By
        If Not Trim(Session("LoginID")).Length = 0 Then
            strFields(5) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        Dim strCriteria As String = "AttributeID = " & Trim(DBID.Text)
        strLogin = "Demo"

        Dim lngAttributeID As Long = CLng(DBID.Text)

        DBID.Text = sngDBID

        'Attempts to select all the attributes for the form
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        obj = CreateObject("EasyAccess.biz")
        ' Fills the attribute list with the distinct names stored in Attribute for this module ID,
        ' sorted by name.
        objRs = CType(obj.EASelect("Select Distinct Attribute from Attribute where EAModule = 'Asset' AND EAModuleID = " & Session("RecordLockSoftwareID") & " order by Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

        If Not objRs.EOF Then
            objRs.MoveFirst()
            While Not objRs.EOF
                AttributesList.Items.Add(New ListItem(CType(objRs.Fields("Attribute").Value, String), CType(objRs.Fields("Attribute").Value, String)))
                objRs.MoveNext()
            End While
        End If
        objRs.Close()
        obj = Nothing 'clean up the TestObject

        ValuesList.Items.Clear()
        ValuesList.Items.Add("")
        Attribute.Text = ""
        AttributeValue.Text = ""
        DBID.Text = ""


        Session.Remove("AttributeSearchCriteria")
        ' Without a locked software record, the filter falls back to all Software-module
        ' attributes.
        If Not IsNothing(Session("RecordlockSoftwareID")) Then
            Session.Add("AttributeSearchCriteria", "EAModule = 'Software' AND EAModuleID = " & Session("RecordlockSoftwareID"))
        Else : Session.Add("AttributeSearchCriteria", "EAModule = 'Software'")
        End If
        Call BindData()
L0:
    End Sub
    ''' <summary>
    ''' Copies non-blank form input into session keys prefixed SoftwareAttributes_ and records the
    ''' owning software as SoftwareID. Blank fields are skipped, so a value saved earlier for such a
    ''' field stays in the session.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            Session.Remove("SoftwareID")
            Session.Add("SoftwareID", Session("RecordLockSoftwareID"))
        End If
        If Not Trim(DBID.Text).Length = 0 Then
            Session.Remove("SoftwareAttributes_DBID")
            Session.Add("SoftwareAttributes_DBID", DBID.Text)
        End If
        ' Reading SelectedItem relies on each list holding at least its placeholder entry.
        If Not Trim(AttributesList.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareAttributes_AttributesList_Text")
            Session.Add("SoftwareAttributes_AttributesList_Text", AttributesList.SelectedItem.Text)

            Session.Remove("SoftwareAttributes_AttributesList_Value")
            Session.Add("SoftwareAttributes_AttributesList_Value", AttributesList.SelectedItem.Value)
        End If
        If Not Trim(ValuesList.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareAttributes_ValuesList_Text")
            Session.Add("SoftwareAttributes_ValuesList_Text", ValuesList.SelectedItem.Text)

            Session.Remove("SoftwareAttributes_ValuesList_Value")
            Session.Add("SoftwareAttributes_ValuesList_Value", ValuesList.SelectedItem.Value)
        End If
        If Not Trim(Attribute.Text).Length = 0 Then
            Session.Remove("SoftwareAttributes_Attribute")
            Session.Add("SoftwareAttributes_Attribute", Attribute.Text)
        End If
        If Not Trim(AttributeValue.Text).Length = 0 Then
            Session.Remove("SoftwareAttributes_AttributeValue")
            Session.Add("SoftwareAttributes_AttributeValue", AttributeValue.Text)
        End If

L0:
    End Sub
    ''' <summary>
    ''' Saved list text and value are written into item 0, the placeholder slot, instead of
    ''' selecting a matching item, and they are restored only as a pair.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Not IsNothing(Session("SoftwareAttributes_DBID")) Then
            DBID.Text = Session("SoftwareAttributes_DBID")
        End If
        If Not IsNothing(Session("SoftwareAttributes_AttributesList_Text")) And Not IsNothing(Session("SoftwareAttributes_AttributesList_Value")) Then
            AttributesList.Items(0).Text = Session("SoftwareAttributes_AttributesList_Text")
            AttributesList.Items(0).Value = Session("SoftwareAttributes_AttributesList_Value")
        End If
        If Not IsNothing(Session("SoftwareAttributes_ValuesList_Text")) And Not IsNothing(Session("SoftwareAttributes_ValuesList_Value")) Then
            ValuesList.Items(0).Text = Session("SoftwareAttributes_ValuesList_Text")
            ValuesList.Items(0).Value = Session("SoftwareAttributes_ValuesList_Value")
        End If
        If Not IsNothing(Session("SoftwareAttributes_Attribute")) Then
            Attribute.Text = Session("SoftwareAttributes_Attribute")
        End If
        If Not IsNothing(Session("SoftwareAttributes_AttributeValue")) Then
            AttributeValue.Text = Session("SoftwareAttributes_AttributeValue")

        End If
L0:
    End Sub

    ''' <summary>
    ''' Removes every SoftwareAttributes_ key and the highlight. Removing SoftwareID as well makes
    ''' Page_Load's restore condition fail.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Session.Remove("SoftwareID")

        Session.Remove("SoftwareAttributes_AttributeID")
        Session.Remove("SoftwareAttributes_DBID")
        Session.Remove("SoftwareAttributes_AttributesList_Text")
        Session.Remove("SoftwareAttributes_AttributesList_Value")
        Session.Remove("SoftwareAttributes_ValuesList_Value")
        Session.Remove("SoftwareAttributes_ValuesList_Text")
        Session.Remove("SoftwareAttributes_Attribute")
        Session.Remove("SoftwareAttributes_AttributeValue")
        Session.Remove("RecordlockSoftwareAttributeID")
        Session.Remove("HighlightedSoftwareAttributeID")
L0:
    End Sub
    ''' <summary>
    ''' First step of a two-step delete: it needs a loaded record in DBID, then turns the button
    ''' into a confirmation prompt and enables Yes and No. Nothing is deleted until Yes_Click runs.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attribute to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

L0:
    End Sub
    ''' <summary>
    ''' Deletes the row in DBID, rebuilds AttributesList from stored attributes, resets paging and
    ''' the delete buttons, then clears the session input and the form.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Check to see if the user was logged out due to inactivity
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sngDBID As String
        Dim strCriteria As String
        Dim obj As Object
        Dim objRs As ADODB.Recordset = New ADODB.RecordsetClass

        ' Val reads the leading number of the text, e.g. "40" gives 40 and "" gives 0, so the
        ' criteria is always numeric.
        strCriteria = "AttributeID = " & Val(DBID.Text)
        obj = CreateObject("EasyAccess.biz")
        sngDBID = obj.EADelete("Attribute", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing 'clean up the TestObject


        'Now re populate the attributes combo box
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        obj = CreateObject("EasyAccess.biz")
        objRs = CType(obj.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Asset' AND EAModuleID = " & Session("RecordlockSoftwareID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
        If Not objRs.EOF Then
            objRs.MoveFirst()
            While Not objRs.EOF
                AttributesList.Items.Add(New ListItem(CType(objRs.Fields("Attribute").Value, String), CType(objRs.Fields("Attribute").Value, String)))
                objRs.MoveNext()
            End While
        End If
        objRs.Close()
        obj = Nothing 'clean up the TestObject

        ' This caption is literal English, not a translated phrase.
        SaveAttribute.Text = "Save Attribute"
        Session.Remove("HighlightedSoftwareAttributeID")
        Session.Remove("SoftwareAttributesPageIndex")
        Session.Add("SoftwareAttributesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Call ClearDirtyData()
        Call Clear_Info()
        Call BindData()
L0:
    End Sub
    ''' <summary>
    ''' Filters the locked software's attributes by substring matches on whatever is in the
    ''' Attribute and AttributeValue boxes, e.g. Attribute "os" adds " And Attribute LIKE '%os%'".
    ''' The filter is stored in the session and used by the BindData call here.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim strCriteria As String = "EAModule = 'Software' AND EAModuleID = " & Session("RecordlockSoftwareID")
        Dim AND_ As String = " And "

        If Trim(Attribute.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & AND_ & "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(AttributeValue.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "AttributeValue LIKE '%" & Replace(Trim(AttributeValue.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & AND_ & "AttributeValue LIKE '%" & Replace(Trim(AttributeValue.Text), "'", "''") & "%'"
            End If
        End If

        If strCriteria = "" Then
            strCriteria = "EAModule = 'Software' AND EAModuleID = " & Session("RecordlockSoftwareID")
        End If

        Session.Remove("AttributeSearchCriteria")
        Session.Add("AttributeSearchCriteria", strCriteria)
        Call BindData()
L0:
    End Sub
    ''' <summary>
    ''' Declared without a return type, so it returns Object; Page_Load ignores the result.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("LoginType") = "Contact" Then


        End If


L0:
    End Function

    Private Sub Software_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Software.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("Software.aspx")
L0:
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareLicenses.aspx")
L0:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")
L0:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Cancels the delete confirmation: Delete returns to its normal caption and state, and Yes and
    ''' No are disabled.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
L0:
    End Sub


    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Drops this page's input, sets the StartNewSoftware and CreateNewSoftware flags, empties the
    ''' grid and disables the tabs before redirecting to the software page.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Call ClearDirtyData()

        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")

        'lock the tabs from the user until a component is either selected or created.
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("SoftwareHighlightedComponentID")

        Response.Redirect("Software.aspx")

L0:
    End Sub

    ''' <summary>
    ''' RecordlockSoftwareID is removed before SaveDirtyData, so SaveDirtyData leaves SoftwareID
    ''' unchanged but still saves the form fields.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")

        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")

        SaveDirtyData()
        Response.Redirect("Component.aspx")

L0:
    End Sub
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
L0:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")

L0:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        'Save the current data in the session object
        SaveDirtyData()
        Response.Redirect("SoftwareAttachments.aspx")
L0:
    End Sub

    ''' <summary>
    ''' These two redirect without calling SaveDirtyData and without the On Error guard.
    ''' </summary>
    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
