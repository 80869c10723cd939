Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports Microsoft.VisualBasic
Imports System.Data.OleDb

Imports ADODB
Imports System.Configuration.ConfigurationManager
Imports System.Net.Mail

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Saves a new attribute and value for the business unit whose ID is in the record-lock session
    ''' key. It refuses a name that already exists on that unit, then inserts the row and resets the
    ''' attribute panel with the grid showing attributes.
    ''' </summary>
    Private Sub SaveBusinessUnitAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBusinessUnitAttribute.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Runs before any check, so it still runs when the save is refused as a duplicate.
        SaveDirtyData()

        Dim ID As Long, EAObject, NumRecs As Object
        ' Only slots 0 to 8 of EARequest are filled. Slots 7 and 8 stay Nothing when the login is
        ' blank.
        Dim EARequest(255), rsRecs, User As Object

        'Check to make sure there is no more than one attribute per BusinessUnit with the same attribute name

        rsRecs = New ADODB.Recordset

        ' Apostrophes are doubled so the text stays inside the SQL literal. For example, O'Neil
        ' becomes 'O''Neil'.
        If Trim(Attribute.Text).Length() Then
            EARequest(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            EARequest(0) = "Attribute = ''"
        End If

        If Trim(AttributeValue.Text).Length() Then
            EARequest(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            EARequest(1) = "AttributeValue = ''"
        End If

        EARequest(2) = "EAModule = 'BusinessUnit'"
        ' The module ID goes in unquoted here, while the duplicate lookup below compares it as a
        ' quoted string.
        EARequest(3) = "EAModuleID = " + Session("RecordlockBusinessUnitID")
        EARequest(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        EAObject = CreateObject("EasyAccess.biz")
        ' The match uses only the attribute name and the unit, not the value. The same name with a
        ' different value is still treated as a duplicate.
        rsRecs = EAObject.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' AND EAModuleID = '" & Session("RecordLockBusinessUnitID") & "' and EAModule = 'BusinessUnit'", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        NumRecs = rsRecs.RecordCount
        ' Any matching row blocks the save. The typed values stay in the form so the user can
        ' change the name.
        If NumRecs > 0 Then

            ErrorMessage.Text = "<script language=" & _
            Chr(34) & "vbscript" & _
            Chr(34) & ">MsgBox  " & _
            Chr(34) & " " & Application.Item(Session("Language") & " This Attribute already exists for this Business Unit. Please specify a unique Attribute.") & _
            " " & Chr(34) & ", vbInformation, " & _
            Chr(34) & Session("MsgBoxTitle") & _
            Chr(34) & "</" & _
            "script>"

            ' The recordset is closed on this exit too, before returning without saving.
            rsRecs.Close()
            EAObject = Nothing
            Exit Sub

        End If

        rsRecs.Close()
        EAObject = Nothing

        ' Parts are not zero-padded, so month 3, day 7 at 9:05:04 gives "-3-7 9:5:4". Unlike the
        ' business unit save, the time is kept rather than fixed at noon.
        If Trim(Date.Now()).Length() And IsDate(Date.Now()) Then
            Dim StringDateWithTimeToMinutes As String = ""
            Dim dtNow As Date = Date.Now()
            StringDateWithTimeToMinutes = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            EARequest(5) = "CreateDate = '" & Trim(StringDateWithTimeToMinutes) & "'"
        Else
            EARequest(5) = "CreateDate = NULL"
        End If

        ' Now is read again, so LastModifiedDate can differ from CreateDate if the second changes
        ' between the two reads.
        If Trim(Date.Now()).Length() And IsDate(Date.Now()) Then
            Dim StringDateWithTimeToMinutes As String = ""
            Dim dtNow As Date = Date.Now()
            StringDateWithTimeToMinutes = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            EARequest(6) = "LastModifiedDate = '" & Trim(StringDateWithTimeToMinutes) & "'"
        Else
            EARequest(6) = "LastModifiedDate = NULL"
        End If

        If Trim(Session("LoginID")).Length() Then
            User = Trim(Session("LoginID"))
            EARequest(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        If Trim(Session("LoginID")).Length() Then
            EARequest(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        EAObject = CreateObject("EasyAccess.biz")
        ' The insert uses whichever of slots 0 to 8 were filled above.
        ID = EAObject.EASave("Attribute", "AttributeID", EARequest, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        Attribute.Text = ""
        AttributeValue.Text = ""
        ' Item 0 is blanked and selected only when the list has items, so an empty list does not
        ' throw.
        If AttributesList.Items.Count > 0 Then
            AttributesList.Items(0).Text = ""
            AttributesList.SelectedIndex = 0
        End If
        If ValuesList.Items.Count > 0 Then
            ValuesList.Items(0).Text = ""
            ValuesList.SelectedIndex = 0
        End If
        ' Journal controls are hidden and the attachment controls below are hidden, so only the
        ' attribute panel shows after a save.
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
        SaveBusinessUnitAttribute.Visible = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True
        ' Disabled while the attribute panel is the one shown.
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

        ' The attribute lock, highlight and page index are cleared, so the rebound grid starts on
        ' its first page with no row highlighted or locked.
        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "Attributes")
        Session.Remove("RecordLockBusinessUnitAttributeID")
        Session.Remove("RecordLockBusinessUnitAttributeIDTryAndGetLock")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        Session.Remove("BusinessUnitPageIndex")

        BindData(Session("BusinessUnitDatagridType"))

        Exit Sub

PROC_ERR:

        ' The error text is made to fit one VBScript string. Double quotes become single quotes,
        ' line breaks become spaces, and "<" becomes a space so the text cannot end the script
        ' tag.
        ErrorMessage.Text = "<script language=" & _
        Chr(34) & "vbscript" & _
        Chr(34) & ">MsgBox  " & _
        Chr(34) & " " & Replace(Replace(Replace(Replace(Err.Description, Chr(34), "'"), vbCr, " "), vbLf, " "), "<", " ") & _
        " " & Chr(34) & ", vbCritical, " & _
        Chr(34) & Session("MsgBoxTitle") & _
        Chr(34) & "</" & _
        "script>"

    End Sub

End Class
