' Resets a department editing page and fills its drop-down lists from a late-bound COM business
' object that returns ADODB recordsets. Choosing an organization reloads the contact list with
' that organization's contacts. ClearDepartment empties every input, refills the reference lists,
' disables actions that need a loaded department and rewrites the session keys for the department
' grid and its record locks. Both methods turn on the PageError handler only when the session
' "Tracing" value is the string "False", so with any other value errors propagate instead of being
' swallowed. ClearDepartment finishes by redirecting back to Department.aspx.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web.Configuration
Imports System.Web.Mail
Imports ADODB

Partial Class Department
    Inherits System.Web.UI.Page

  ''' <summary>
  ''' Rebuilds the contact list from the organization selected in OrganizationDropDown. A selected
  ''' value of zero leaves the current contacts untouched.
  ''' </summary>
  Private Sub OrganizationDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationDropDown.SelectedIndexChanged
    If Session("Tracing") = "False" Then
      On Error GoTo PageError
    End If

    ' A session without a LoggedIn entry is sent to the login page with a timeout flag instead of
    ' querying the business object.
    If Session("LoggedIn") Is Nothing Then
      Response.Redirect("Login.aspx?SessionTimeout=True")
    End If

    Dim objBiz As Object
    Dim objrs As New ADODB.Recordset
    Dim SelectedOrganizationValue As String

    SelectedOrganizationValue = OrganizationDropDown.SelectedItem.Value

    ' The value is a string compared with the number 0, so VB converts it numerically, and "0"
    ' skips the reload.
    If Not IsNothing(OrganizationDropDown.SelectedItem) And SelectedOrganizationValue <> 0 Then

      ContactDropDown.Items.Clear()
      ' A blank first entry keeps a real contact from being preselected.
      ContactDropDown.Items.Add(" ")

      'Populates the Contacts drop-down

      objBiz = CreateObject("EasyAccess.biz")

      ' The filter is built by parsing the value as a Long and formatting it again with the
      ' invariant culture, so only a plain number reaches the condition. For example "42" gives
      ' "OrganizationID = 42", and a non-numeric value throws before the call. The call passes the
      ' table, column list, filter, a 9999 row cap, sort order and the caller's login type, login
      ' ID and session ID.
      objrs = objBiz.EAGet("Contact", "ContactID, FirstName, LastName", "OrganizationID = " & Long.Parse(SelectedOrganizationValue, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture), 9999, "LastName, FirstName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

      If objrs.EOF <> True Then
        objrs.MoveFirst()
        Do While Not objrs.EOF
          ' Contacts with a null FirstName are skipped. The others are shown as "First Last", with
          ' ContactID as the item value.
          If Not IsDBNull(objrs.Fields("FirstName").Value) Then
            ContactDropDown.Items.Add(New ListItem(objrs.Fields("FirstName").Value & " " & objrs.Fields("LastName").Value, objrs.Fields("ContactID").Value))
          End If
          objrs.MoveNext()
        Loop
      End If

      objrs.Close()

      objBiz = Nothing

    End If

    Exit Sub

' An error trapped here ends the handler silently, and the contact list may be only partly filled.
PageError:

  End Sub

  ''' <summary>
  ''' Returns the page to an empty "new department" state and refills each reference list with a
  ''' blank first entry followed by the rows from the business object.
  ''' </summary>
  Public Sub ClearDepartment()

    If Session("Tracing") = "False" Then
      On Error GoTo PageError
    End If

    Dim objBiz As Object
    Dim objrs As New ADODB.Recordset

    Name.Text = ""
    Address.Text = ""
    Phone.Text = ""
    Fax.Text = ""
    City.Text = ""
    Comment.Text = ""
    Zip.Text = ""
    Vendor.Text = ""
    Website.Text = ""
    Country.Text = ""
    DBID.Text = ""

    StartDate.Text = ""
    EndDate.Text = ""
    RenewalDate.Text = ""
    ExpiryDate.Text = ""

    ' The heading is looked up in Application state under a key made of the session Language value
    ' plus " Department Information".
    Label1.Text = Application.Item(Session.Item("Language") & " Department Information")

    CompanyDropDown.Items.Clear()
    SiteDropDown.Items.Clear()
    OrganizationDropDown.Items.Clear()
    ClearDirtyData()

    ' The list was cleared just above, so this test is always true and the company list is always
    ' reloaded. The same holds for the business unit and site checks below.
    If CompanyDropDown.Items.Count < 1 Then

      CompanyDropDown.Items.Add(" ")

      'Populates the Company drop-down

      objBiz = CreateObject("EasyAccess.biz")

      ' The "1=1" filter matches every company, up to 99999 rows, sorted by name.
      objrs = objBiz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

      If objrs.EOF <> True Then
        Do While Not objrs.EOF
          CompanyDropDown.Items.Add(New ListItem(objrs.Fields("CompanyName").Value, objrs.Fields("CompanyID").Value))
          objrs.MoveNext()
        Loop
      End If

      objrs.Close()

      objBiz = Nothing

    End If

    'Populates the BusinessUnit drop-down

    BusinessUnitDropDown.Items.Clear()
    If BusinessUnitDropDown.Items.Count < 1 Then
      BusinessUnitDropDown.Items.Add(" ")
    End If

    SiteDropDown.Items.Clear()
    If SiteDropDown.Items.Count < 1 Then
      SiteDropDown.Items.Add(" ")
    End If

    ' ContactDropDown is not cleared here, so it gets a blank entry only when it is already empty.
    If ContactDropDown.Items.Count < 1 Then
      ContactDropDown.Items.Add(" ")
    End If

    'Populates the State Drop-down

    State.Items.Clear()
    State.Items.Add(" ")

    objBiz = CreateObject("EasyAccess.biz")

    objrs = objBiz.getStates(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

    If objrs.EOF <> True Then
      objrs.MoveFirst()
    End If

    ' An empty recordset skips the loop and leaves only the blank entry.
    Do While Not objrs.EOF
      ' A ListItem built from text alone also uses that text as its value, so the state name is
      ' what gets posted.
      State.Items.Add(New ListItem(objrs.Fields("State").Value))
      objrs.MoveNext()
    Loop

    objrs.Close()

    objBiz = Nothing

    'Populates the Status drop-down

    Status.Items.Clear()
    Status.Items.Add(" ")

    objBiz = CreateObject("EasyAccess.biz")

    objrs = objBiz.getCompanyStatusList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

    If objrs.EOF <> True Then
      objrs.MoveFirst()
    End If

    Do While Not objrs.EOF
      Status.Items.Add(objrs.Fields("CompanyStatus").Value)
      objrs.MoveNext()
    Loop

    objrs.Close()

    objBiz = Nothing

    'Populates the SLA drop-down

    SLA.Items.Clear()
    SLA.Items.Add(" ")

    objBiz = CreateObject("EasyAccess.biz")

    objrs = objBiz.getSLAShortList("Department", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

    If objrs.EOF <> True Then
      objrs.MoveFirst()
    End If

    Do While Not objrs.EOF
      SLA.Items.Add(objrs.Fields("SLAName").Value)
      objrs.MoveNext()
    Loop

    objrs.Close()

    objBiz = Nothing

    'Populates the Category drop-down

    Category.Items.Clear()
    Category.Items.Add(" ")

    objBiz = CreateObject("EasyAccess.biz")

    objrs = objBiz.getCompanyCategoryList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

    If objrs.EOF <> True Then
      objrs.MoveFirst()
    End If

    Do While Not objrs.EOF
      Category.Items.Add(objrs.Fields("CompanyCategory").Value)
      objrs.MoveNext()
    Loop

    objrs.Close()

    objBiz = Nothing

    'Populate the Connectivity Drop-down

    Connectivity.Items.Clear()
    Connectivity.Items.Add(" ")

    objBiz = CreateObject("EasyAccess.biz")

    objrs = objBiz.getConnectivityList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

    If objrs.EOF <> True Then
      objrs.MoveFirst()
    End If

    Do While Not objrs.EOF
      Connectivity.Items.Add(objrs.Fields("Connectivity").Value)
      objrs.MoveNext()
    Loop

    objrs.Close()

    objBiz = Nothing

    SaveDepartment.Text = Application.Item(Session.Item("Language") & " Save")

    'Reset the Button captions
    DeleteDepartment.Text = Application.Item(Session.Item("Language") & " Delete")

    'Disable the Delete buttons
    DeleteDepartment.Enabled = False
    ' The Yes and No confirmation buttons for deleting are disabled together with the Delete
    ' button.
    Yes.Enabled = False
    No.Enabled = False


    'Remove the Department datagrid ID from the session
    Session.Remove("DepartmentDatagridType")

    Session.Remove("HighlightedDepartmentDatagridID")

    'Now add the Department datagrid ID to the session
    Session.Add("DepartmentDatagridType", "Clear")

    Session.Remove("RecordLockDepartmentAttributeID")


    Session.Remove("DepartmentPageIndex")

    'The following line unlocks the current department should the user click on the clear button.
    Session.Remove("RecordLockDepartmentID")

    'Remove the Department datagrid Search Criteria from the session
    Session.Remove("DepartmentSearchCriteria")

    ' "1=2" is never true, so any query filtered by this criteria returns no departments.
    Session.Add("DepartmentSearchCriteria", "1=2")


    ShowAttachment.Enabled = False
    SaveToDisk.Enabled = False
    DeleteAttachment.Enabled = False
    AddAttachment.Enabled = False

    SaveAttribute.Enabled = False
    SaveJournal.Enabled = False

    ShowOpenIncidents.Enabled = False
    ShowChangeRequests.Enabled = False
    ShowProjects.Enabled = False
    ShowAudit.Enabled = False
    ShowJournalEntries.Enabled = False
    ShowAssociations.Enabled = False
    ShowAttributes.Enabled = False
    ShowAssets.Enabled = False
    ShowAttachments.Enabled = False

    SaveJournal.Enabled = False
    SaveJournal.Text = Application.Item(Session.Item("Language") & " Save Journal Entry")
    ' The journal controls stay visible but are disabled and emptied, because no department is
    ' loaded.
    JournalEntry.Visible = True
    SaveJournal.Visible = True
    DeleteJournalEntry.Visible = True
    DeleteJournalEntry.Enabled = False
    DeleteJournalEntryYes.Visible = True
    DeleteJournalEntryNo.Visible = True
    JournalEntriesButton.Enabled = False
    JournalEntry.Enabled = False
    JournalEntry.Text = ""

    ' The attribute and attachment editors are hidden completely rather than just disabled.
    SelectPreDefinedAttributeLabel.Visible = False
    OrLabel.Visible = False
    CreateNewAttributeLabel.Visible = False
    AttributesList.Visible = False
    ValuesList.Visible = False
    AttributeValue.Visible = False
    Attribute.Visible = False
    SaveAttribute.Visible = False
    ClearAttribute.Visible = False
    DeleteAttribute.Visible = False
    DeleteAttributeYes.Visible = False
    DeleteAttributeNo.Visible = False
    ValueLabel1.Visible = False
    ValueLabel2.Visible = False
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
    Attachments.Enabled = False

    Session.Remove("RecordLockDepartmentJournalEntryID")
    Session.Remove("RecordLockDepartmentAttributeID")

    ' The browser is sent back to Department.aspx, so the next request starts with the session
    ' keys set above.
    Response.Redirect("Department.aspx")

' A trapped error while filling the lists ends the method here. The record locks are still
' released, but the other session cleanup and the redirect are skipped.
PageError:

    Session.Remove("RecordLockDepartmentID")
    Session.Remove("RecordLockDepartmentAttributeID")
    Session.Remove("RecordLockDepartmentJournalEntryID")

    Exit Sub

  End Sub

End Class
