' Runs the attribute panel of the Department page. It adds a name/value attribute to the locked
' department, deletes one in two steps (ask, then confirm), fills the value list from predefined
' attributes and switches the grid to attributes. Each data step creates a late-bound
' EasyAccess.biz object and passes it filter or field strings built here, plus the session's login
' type, login ID and session ID. The handlers share session keys: the record-lock keys identify
' the department and attribute rows, DepartmentDatagridType picks what BindData shows, and the
' highlight and page-index keys are dropped before each rebind. IDs go through IdLiteral before
' being spliced into filters, and text values have single quotes doubled.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports FreeTextBoxControls

Partial Public Class Department
    Inherits System.Web.UI.Page


#Region " Attributes "


    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        ' When tracing is off, any runtime error jumps to the empty ErrorHandler label at the end,
        ' so the handler quietly stops partway. When tracing is on, the tracing value is echoed to
        ' the response and errors are not caught here.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write(Session("Tracing") & "<br>")
        End If

        SaveDirtyData()

        ' Each slot holds one "Column = literal" assignment for EASave. Slots 0 to 8 are filled
        ' here, and slots 7 and 8 stay Nothing when the login ID is blank.
        Dim fieldsArray(255) As Object
        Dim lRecordID As Long
        Dim oEAObject As Object
        Dim rsEAResults As New ADODB.Recordset

        If Trim(Attribute.Text).Length <> 0 Then
            ' Quotes are doubled so a name like O'Neil becomes the literal 'O''Neil'. A blank box
            ' stores an empty string, not NULL.
            fieldsArray(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            fieldsArray(0) = "Attribute = ''"
        End If

        If Trim(AttributeValue.Text).Length <> 0 Then
            fieldsArray(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            fieldsArray(1) = "AttributeValue = ''"
        End If

        fieldsArray(2) = "EAModule = 'Department'"
        ' IdLiteral throws if the session department ID is missing or not a whole number, which
        ' ends the save before the duplicate check or the write.
        fieldsArray(3) = "EAModuleID = " & IdLiteral(Session("RecordlockDepartmentID"))
        fieldsArray(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Check to see if a record with the same Attribute does not already exist
        oEAObject = CreateObject("EasyAccess.biz")
        ' The filter escapes the name the same way as slot 0, so the check looks for exactly the
        ' name about to be saved under this department and module. Any returned row blocks the
        ' save.
        rsEAResults = oEAObject.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' AND EAModuleID = '" & IdLiteral(Session("RecordlockDepartmentID")) & "' and EAModule = 'Department'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rsEAResults.RecordCount > 0 Then
            ' The message reaches the browser as a client-side VBScript MsgBox placed in the
            ' ErrorMessage label. Its text is looked up in Application under the session language
            ' followed by the English wording.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " This Attribute already exists for this Department. Please specif a unique Attribute.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            rsEAResults.Close()
            oEAObject = Nothing
            Exit Sub
        End If

        rsEAResults.Close()
        oEAObject = Nothing

        ' The two timestamps come from separate reads of the clock, so they can differ if a second
        ' ticks between them. Parts are not zero-padded: 9:05:07 is written as 9:5:7.
        If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
            Dim sFormattedDateTime As String = ""
            Dim dtNow As Date = Date.Now
            sFormattedDateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            fieldsArray(5) = "CreateDate = '" & Trim(sFormattedDateTime) & "'"
        Else
            fieldsArray(5) = "CreateDate = NULL"
        End If

        If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
            Dim sFormattedDateTime As String = ""
            Dim dtNow As Date = Date.Now
            sFormattedDateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            fieldsArray(6) = "LastModifiedDate = '" & Trim(sFormattedDateTime) & "'"
        Else
            fieldsArray(6) = "LastModifiedDate = NULL"
        End If

        ' The submitter and last-modified-by columns are only sent when the login ID is non-blank.
        If Trim(Session("LoginID")).Length <> 0 Then
            Dim sTempLoginID As Object = Trim(Session("LoginID"))
            fieldsArray(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        If Trim(Session("LoginID")).Length <> 0 Then
            fieldsArray(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        'Same eaModuleID, new AttributeID - Save the new record to the database
        oEAObject = CreateObject("EasyAccess.biz")
        ' EASave writes the assignments to the Attribute table, with AttributeID as the key
        ' column, and its return value lands in lRecordID.
        lRecordID = oEAObject.EASave("Attribute", "AttributeID", fieldsArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAObject = Nothing

        ' Clearing both boxes and selecting the blank first item of each list leaves the form
        ' empty for the next entry.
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

        ' Shows the attribute controls, hides the journal and attachment controls, and disables
        ' the Attributes button to mark it as the active view.
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True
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

        ' No attribute stays selected after a save. The grid is set to Attributes with its
        ' highlight and page index cleared before it is rebound.
        Session.Remove("RecordLockDepartmentAttributeID")

        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Attributes")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")


        BindData(Session("DepartmentDatagridType"))

' Shared On Error target. It holds no code, so an error simply ends the handler.
ErrorHandler:
    End Sub

    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write(Session("Tracing") & "<br>")
        End If

        ' Asking to delete needs a non-blank DBID. The delete itself filters on the session
        ' attribute ID, not on DBID.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attribute to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' First step of the two-step delete. The button shows the localized "Are you Sure?" and is
        ' disabled while Yes and No are enabled; the Yes and No handlers restore it.
        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False
        DeleteAttributeYes.Enabled = True
        DeleteAttributeNo.Enabled = True

ErrorHandler:
    End Sub

    Private Sub DeleteAttributeYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write(Session("Tracing") & "<br>")
        End If

        ' A lost session goes to the login page before any session ID is read.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsEAResults As New ADODB.Recordset
        Dim sResult As String
        Dim sSQL As String

        ' The filter pins the attribute ID, department ID and module together, so an attribute ID
        ' left over from another department matches no row. If either session key is absent,
        ' IdLiteral fails before EADelete runs.
        sSQL = "AttributeID = " & IdLiteral(Session("RecordLockDepartmentAttributeID")) & " And EAModuleID = " & IdLiteral(Session("RecordLockDepartmentID")) & " And EAModule = 'Department'"

        Dim oEAObject As Object
        oEAObject = CreateObject("EasyAccess.biz")
        sResult = oEAObject.EADelete("Attribute", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAObject = Nothing
        ClearDirtyData()

        ' The deleted row can no longer be highlighted, so the highlight and page index are
        ' cleared before the rebind.
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("RecordLockDepartmentAttributeID")
        Session.Remove("DepartmentPageIndex")
        BindData(Session("DepartmentDatagridType"))

        SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False


ErrorHandler:
    End Sub

    Private Sub DeleteAttributeNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttributeNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write(Session("Tracing") & "<br>")
        End If

        ' Cancelling restores the delete button's caption and state without touching any data.
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete Attribute")
        DeleteAttribute.Enabled = True
        DeleteAttributeYes.Enabled = False
        DeleteAttributeNo.Enabled = False

ErrorHandler:
    End Sub
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            Response.Write(Session("Tracing") & "<br>")
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsEAResults As New ADODB.Recordset
        Dim oEAObject As Object, oAttributeName As Object, oAttributeID As Object

        ' Only an item with a non-blank Value loads predefined values. The blank first item, as
        ' selected after a save, takes the Else branch and clears the form.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            oAttributeID = AttributesList.SelectedItem.Value
            oAttributeName = AttributesList.SelectedItem.Text

            Attribute.Text = Trim(oAttributeName)

            ValuesList.Items.Clear()
            ' A one-space first item keeps a blank choice at the top of the value list.
            ValuesList.Items.Add(" ")

            oEAObject = CreateObject("EasyAccess.biz")
            ' Predefined values are matched on AttributeName equal to the selected item's Value,
            ' not its displayed Text, under module 'Contact', and sorted by AttributeValue.
            rsEAResults = oEAObject.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Contact' AND AttributeName = '" & Replace(Trim(oAttributeID), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsEAResults.EOF = False Then
                While rsEAResults.EOF = False
                    ' Each row becomes an item whose text is the value and whose Value is the
                    ' PreDefinedAttributeID.
                    ValuesList.Items.Add(New ListItem(rsEAResults.Fields("AttributeValue").Value, rsEAResults.Fields("PreDefinedAttributeID").Value))
                    rsEAResults.MoveNext()
                End While
            End If

            rsEAResults.Close()
            oEAObject = Nothing

            AttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save Attribute")
        Else
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            ' A blank selection clears DBID, the boxes and the value list, and relabels the save
            ' button "Modify Attribute".
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify Attribute")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If


ErrorHandler:
    End Sub

    ''' <summary>
    ''' Turns a session value into a plain whole number for filter text: " 42 " gives "42" and "-7"
    ''' gives "-7". "4.5", "1,000", Nothing (which CStr makes empty) or anything outside the Long
    ''' range throws, so the spliced text can only be digits with an optional leading minus.
    ''' </summary>
    Private Function IdLiteral(ByVal value As Object) As String
        Return Long.Parse(Trim(CStr(value)), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Also drops the three search-sort keys, so a sort from an earlier search is not carried into
    ''' the attribute grid. There is no On Error here, so errors are not caught.
    ''' </summary>
    Private Sub ShowAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttributes.Click
        Session.Remove("DepartmentDatagridType")

        Session.Add("DepartmentDatagridType", "Attributes")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")
        Session.Remove("DepartmentSearchSortColumn")
        Session.Remove("DepartmentSearchSortOrder")
        Session.Remove("DepartmentSearchSortColumnNumber")

        BindData(Session("DepartmentDatagridType"))
    End Sub

#End Region

#Region "Auto-Generated"
    
    
#End Region
   
End Class
