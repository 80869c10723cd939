Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB


Partial Public Class f
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' This adds one attribute to the open organization. After SaveDirtyData it builds "Field =
    ''' value" fragments, refuses a name already used for this organization, and stamps the dates
    ''' and login ID. It then saves through EASave, clears the inputs, shows the attribute panel and
    ''' rebinds the grid.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        If Session("Tracing") = "False" Then
            ' With tracing off, errors jump to ErrorHandler and are shown through ShowMessage;
            ' with tracing on, they propagate.
            On Error GoTo ErrorHandler
        End If

        ' SaveDirtyData runs before the duplicate check, so it happens even when the attribute is
        ' then refused.
        SaveDirtyData()

        ' Indexes 0 to 8 are used. Indexes 7 and 8 are filled only when a login ID is present;
        ' otherwise they stay Nothing like the rest.
        Dim rowValues(255) As Object
        Dim AttributeID As Long
        Dim Records As Recordset = New RecordsetClass
        Dim MyBizObject

        ' A blank name or value is stored as an empty string, not NULL, and single quotes are
        ' doubled for the SQL literal.
        If Trim(Attribute.Text).Length <> 0 Then
            rowValues(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            rowValues(0) = "Attribute = ''"
        End If

        If Trim(AttributeValue.Text).Length <> 0 Then
            rowValues(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            rowValues(1) = "AttributeValue = ''"
        End If

        ' The module and ID tie the row to the organization held in RecordLockOrganizationID.
        rowValues(2) = "EAModule = 'Organization'"
        rowValues(3) = "EAModuleID = " + Session("RecordlockOrganizationID")

        ' AgentID is set to the login ID, with quotes doubled.
        rowValues(4) = "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'"

        'CHECK TO MAKE SURE ITS A UNIQUE ATTRIBUTE ENTRY FOR THIS ORG 
        MyBizObject = CreateObject("EasyAccess.biz")
        ' This is the duplicate check: any Attribute row with the same trimmed name for this
        ' organization and module blocks the save.
        Records = MyBizObject.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'" & " AND EAModuleID = '" & Session("RecordLockOrganizationID") & "' And EAModule = 'Organization'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The recordset is closed on both paths, whether the handler stops here or goes on.
        If Records.RecordCount > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " This Attribute already exists for this Organization. Please specify a unique Attribute.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" + "script>"
            Records.Close()
            Exit Sub
        End If
        Records.Close()
        MyBizObject = Nothing

        ' Dates use an unpadded year-month-day hour:minute:second form, so 9:05:07 becomes 9:5:7.
        ' CreateDate and LastModifiedDate each read the clock separately.
        If Not (Trim(CStr(Date.Now)).Length = 0) And IsDate(Date.Now) Then
            Dim myDateString As String
            myDateString = ""
            Dim dtNow As Date = Date.Now
            myDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            rowValues(5) = "CreateDate = '" & Trim(myDateString) & "'"
        Else
            rowValues(5) = "CreateDate = NULL"
        End If

        If Not (Trim(CStr(Date.Now)).Length = 0) And IsDate(Date.Now) Then
            Dim myDateString As String
            myDateString = ""
            Dim dtNow As Date = Date.Now
            myDateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            rowValues(6) = "LastModifiedDate = '" & Trim(myDateString) & "'"
        Else
            rowValues(6) = "LastModifiedDate = NULL"
        End If


        ' If the session LoginID is missing or blank, Trim gives an empty string and Submitter and
        ' LastModifiedBy are left out of the fragments.
        If Trim(Session("LoginID")).Length <> 0 Then
            Dim Submitter
            Submitter = Trim(Session("LoginID"))
            rowValues(7) = "Submitter = '" + Trim(Replace(Session("LoginID"), "'", "''")) + "'"
        End If

        'ADD LAST MODIFIED BY
        If Trim(Session("LoginID")).Length <> 0 Then
            rowValues(8) = "LastModifiedBy = '" + Trim(Replace(Session("LoginID"), "'", "''")) + "'"
        End If

        'SAVE ATTRIBUTE

        MyBizObject = CreateObject("EasyAccess.biz")
        ' The save passes the caller's login type, login ID and session ID, like the file's other
        ' EASave, EAGet and EADelete calls.
        AttributeID = MyBizObject.EASave("Attribute", "AttributeID", rowValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizObject = Nothing

        ' Both text boxes are emptied, and each drop-down that has items is returned to its first
        ' item with that item's text blanked.
        Attribute.Text = ""
        AttributeValue.Text = ""
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If
        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If

        ' In the panel swap, journal controls are hidden, all attribute controls are shown with
        ' the Attributes button disabled as the active view, and attachment controls are hidden
        ' with their button enabled.
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.enabled = True

        'SHOW NEW ATTRIBUTES BUTTONS AND INPUTS
        SelectPreDefinedAttributeLabel.Visible = True
        OrLabel.Visible = True
        CreateNewAttributeLabel.Visible = True
        AttributesList.Visible = True
        ValuesList.Visible = True
        AttributeValue.Visible = True
        Attribute.Visible = True
        SaveAttribute.Visible = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        AttributesButton.Enabled = False

        'HIDE ATTACHMENT CONTROLS
        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False
        Attachments.Enabled = True

        'SHOW ATTRIBUTES IN DATAGRID
        Session.Remove("OrganizationDatagridType")
        ' The grid switches to Attributes with no highlight, no chosen attribute and the first
        ' page before BindData reloads it.
        Session.Add("OrganizationDatagridType", "Attributes")
        Session.Remove("RecordLockOrganizationAttributeID")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        BindData(Session("OrganizationDatagridType"))


' ExitHere keeps the success path from falling into the handler.
ExitHere:
        Exit Sub

ErrorHandler:
        ' A redirect's ThreadAbortException is not reported; other errors show their description.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
        GoTo ExitHere
    End Sub

#Region "Delete Attribute"
    ''' <summary>
    ''' This is the first step of the two-step delete. DBID must hold a value; then the Delete
    ''' button becomes an "Are you Sure?" prompt and Yes and No are enabled.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Or evaluates both sides, and Trim of Nothing gives an empty string, so a missing value
        ' also counts as blank.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attribute to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</" + "script>"
            Exit Sub
        End If

        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False
        DeleteAttributeYes.Enabled = True
        DeleteAttributeNo.Enabled = True

ExitHere:
        Exit Sub

' Errors here end the handler without a message.
ErrorHandler:
        GoTo ExitHere

    End Sub

    ''' <summary>
    ''' This deletes the chosen attribute, matched by RecordLockOrganizationAttributeID and limited
    ''' to this organization and module. It then runs ClearDirtyData, rebinds the grid and restores
    ''' the Save and Delete labels.
    ''' </summary>
    Private Sub DeleteAttributeYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Result As String
        Dim CriteriaString As String
        Dim MyBizObject
        Dim Records As Recordset = New RecordsetClass

        ' Both IDs are concatenated unquoted, as numbers.
        CriteriaString = "AttributeID = " & Session("RecordLockOrganizationAttributeID") & " And EAModuleID = " & Session("RecordLockOrganizationID") & " And EAModule = 'Organization'"
        MyBizObject = CreateObject("EasyAccess.biz")
        ' Only rows of module Organization carrying the current organization's ID can match, so an
        ' attribute ID from another record deletes nothing.
        Result = MyBizObject.EADelete("Attribute", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizObject = Nothing

        'CLEAR DIRTY DATA
        ClearDirtyData()

        'REFRESH DATAGRID
        Session.Remove("HighlightedOrganizationDatagridID")
        ' The deleted row's ID and the highlight are dropped so nothing stays selected after the
        ' rebind.
        Session.Remove("RecordLockOrganizationAttributeID")
        Session.Remove("OrganizationPageIndex")
        BindData(Session("OrganizationDatagridType"))

        'RESET BUTTON LABELS AND DISABLE
        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        ' Button labels come from the Application table, keyed by language plus the English label.
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False


ExitHere:
        Exit Sub

ErrorHandler:
        GoTo ExitHere

    End Sub

    ''' <summary>
    ''' This cancels the delete prompt and restores the three buttons to their resting states.
    ''' </summary>
    Private Sub DeleteAttributeNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

ExitHere:
        Exit Sub

ErrorHandler:
        GoTo ExitHere

    End Sub
#End Region

    ''' <summary>
    ''' This reacts to picking a predefined attribute. A non-blank value fills the Attribute box
    ''' from the item's text and reloads ValuesList from PreDefinedAttribute rows for that name. A
    ''' blank choice instead clears DBID and both inputs.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' The redirect ends the request; with tracing off, the handler below stays silent.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim MyBizObject
        Dim Records As Recordset = New RecordsetClass
        Dim AttributeNamesSelected
        Dim AttributeNamesSelected2

        'GET ATTRIBUTE NAMES
        'SET DDL SELECTED VALUE

        If Not IsNothing(AttributesList.SelectedItem.Text) And Trim(AttributesList.SelectedItem.Value).Length <> 0 Then
            ' The item's Value is used for the lookup, and its Text is what the user sees and what
            ' goes into the Attribute box.
            AttributeNamesSelected = AttributesList.SelectedItem.Value
            AttributeNamesSelected2 = AttributesList.SelectedItem.Text
            Attribute.Text = Trim(CStr(AttributeNamesSelected2))

            'GET ATTRIBUTEVALUES
            ValuesList.Items.Clear()
            ' A blank first item lets the user leave the value unchosen.
            ValuesList.Items.Add(" ")
            MyBizObject = CreateObject("EasyAccess.biz")
            ' Predefined values are read from rows whose EAModule is 'Contact' and whose
            ' AttributeName equals the selected value, sorted by AttributeValue.
            Records = MyBizObject.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(CStr(AttributeNamesSelected)), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Records.EOF = False Then
                Do While Not Records.EOF
                    ' Each item shows the value and carries its PreDefinedAttributeID as the item
                    ' value.
                    ValuesList.Items.Add(New ListItem(CStr(Records.Fields.Item("AttributeValue").Value), CStr(Records.Fields.Item("PreDefinedAttributeID").Value)))
                    Records.MoveNext()
                Loop
            End If
            Records.Close()
            MyBizObject = Nothing
            AttributeValue.Text = ""
            ' A real choice labels the button Save Attribute, while the blank branch below labels
            ' it Modify Attribute.
            SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        Else
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify Attribute")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

ExitHere:
        Exit Sub

' Errors, including having no selected item, end the handler silently.
ErrorHandler:
        GoTo ExitHere

    End Sub

#Region "Show Attributes"

    ''' <summary>
    ''' Show Attribute Datagrids
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub ShowAttributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click

        ' This is the same reset as ShowAttachments_Click but for attributes: the highlight, the
        ' page and the sort keys are cleared before BindData runs.
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Attributes")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        Session.Remove("OrganizationSearchSortColumn")
        Session.Remove("OrganizationSearchSortOrder")
        Session.Remove("OrganizationSearchSortColumnNumber")
        BindData(Session("OrganizationDatagridType"))

    End Sub

#End Region

End Class
