' Resets the business unit page to a blank, new-record state. It empties every input and list,
' drops session keys for record locks, highlighting and grid paging, and reloads the lookup
' dropdowns from the EasyAccess.biz COM component as ADODB recordsets. It then rebinds the grid in
' "Clear" mode and disables or hides the journal, attribute and attachment controls, since no
' record is selected. Finally it redirects back to BusinessUnit.aspx. Most lookups use the same
' pattern: create the component, fetch a recordset using the session's login type, login ID and
' session ID, add a leading blank item, read to EOF, then close.
Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

#Region " Control Events "
    
#End Region

#Region "Page Methods"  
    Public Sub ClearBusinessUnit()    
        ' Error trapping is switched on only when the Tracing session value is "False". A runtime
        ' error then jumps to CatchException, which skips every remaining step, including the
        ' final redirect.
        If Session("Tracing") = "False" Then On Error GoTo CatchException
        ClearDirtyData()
        Dim objBusinessUnitData As Object
        Dim rsBusinessUnitData As New ADODB.Recordset

        'Check to see if user is logged in
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Captions are localized by reading application state under a key made of the session
        ' language plus the English text. For example, language "English" gives the key "English
        ' Business Unit Information".
        Label1.Text = Application.Item(Session("Language") & " Business Unit Information")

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

        ' CompanyDropDown is cleared only here and is refilled further down without another clear.
        CompanyDropDown.Items.Clear()
        SiteDropDown.Items.Clear()
        OrganizationDropDown.Items.Clear()
        DepartmentDropDown.Items.Clear()
        ContactDropDown.Items.Clear()

        JournalEntry.Text = ""

        AttributesList.Items.Clear()
        Attribute.Text = ""
        AttributeValue.Text = ""
        ValuesList.Items.Clear()

        ' Removing these keys stops the page from pointing at the previously selected or locked
        ' business unit.
        Session.Remove("RecordLockBusinessUnitID")
        Session.Remove("HighlightedBusinessUnitID")

        State.Items.Clear()
        ' The blank first entry lets the dropdown show no state selected.
        State.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        rsBusinessUnitData = objBusinessUnitData.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is called only on a non-empty recordset, because ADODB raises an error when
        ' moving within an empty one.
        If rsBusinessUnitData.EOF = False Then
            rsBusinessUnitData.MoveFirst()
        End If

        While Not rsBusinessUnitData.EOF()
            ' A ListItem built from text alone uses the state name as both its text and its value.
            State.Items.Add(New ListItem(rsBusinessUnitData.Fields("State").Value))
            rsBusinessUnitData.MoveNext()
        End While
        ' The recordset is closed before the same variable receives the next lookup.
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing

        Status.Items.Clear()
        Status.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        rsBusinessUnitData = objBusinessUnitData.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsBusinessUnitData.EOF = False Then
            rsBusinessUnitData.MoveFirst()
        End If

        While Not rsBusinessUnitData.EOF()
            Status.Items.Add(rsBusinessUnitData.Fields("CompanyStatus").Value)
            rsBusinessUnitData.MoveNext()
        End While
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing

        SLA.Items.Clear()
        SLA.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        ' Unlike the other lookups, this call passes the literal "BusinessUnit" ahead of the
        ' session arguments.
        rsBusinessUnitData = objBusinessUnitData.getSLAShortList("BusinessUnit", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsBusinessUnitData.EOF = False Then
            rsBusinessUnitData.MoveFirst()
        End If

        While Not rsBusinessUnitData.EOF()
            SLA.Items.Add(rsBusinessUnitData.Fields("SLAName").Value)
            rsBusinessUnitData.MoveNext()
        End While
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing

        Category.Items.Clear()
        Category.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        rsBusinessUnitData = objBusinessUnitData.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsBusinessUnitData.EOF = False Then
            rsBusinessUnitData.MoveFirst()
        End If

        While Not rsBusinessUnitData.EOF()
            Category.Items.Add(rsBusinessUnitData.Fields("CompanyCategory").Value)
            rsBusinessUnitData.MoveNext()
        End While
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing

        Connectivity.Items.Clear()
        Connectivity.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        rsBusinessUnitData = objBusinessUnitData.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsBusinessUnitData.EOF = False Then
            rsBusinessUnitData.MoveFirst()
        End If

        While Not rsBusinessUnitData.EOF()
            Connectivity.Items.Add(rsBusinessUnitData.Fields("Connectivity").Value)
            rsBusinessUnitData.MoveNext()
        End While
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing

        CompanyDropDown.Items.Add(" ")
        objBusinessUnitData = CreateObject("EasyAccess.biz")
        rsBusinessUnitData = objBusinessUnitData.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' This loop has no MoveFirst and relies on the cursor already starting at the first row.
        If rsBusinessUnitData.EOF = False Then
            While Not rsBusinessUnitData.EOF()
                ' The company name is the visible text and CompanyID is the item value, so later
                ' code can read the selected ID from the value.
                CompanyDropDown.Items.Add(New ListItem(rsBusinessUnitData.Fields("CompanyName").Value, rsBusinessUnitData.Fields("CompanyID").Value))
                rsBusinessUnitData.MoveNext()
            End While
        End If
        rsBusinessUnitData.Close()
        objBusinessUnitData = Nothing
       
        Session.Remove("BusinessUnitDatagridType")
        ' The datagrid type is reset to "Clear", and BindData receives that value from the
        ' session.
        Session.Add("BusinessUnitDatagridType", "Clear")
        BindData(Session("BusinessUnitDatagridType"))
        NumFoundLabel.Text = ""
        PageLabel1.Text = ""
        SaveBusinessUnit.Text = Application.Item(Session("Language") & " Save")
        Session.Remove("HighlightedBusinessUnitID")
        DeleteBusinessUnit.Text = Application.Item(Session("Language") & " Delete")
        ' Actions that need a selected business unit are disabled, because clearing leaves no
        ' record selected.
        DeleteBusinessUnit.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        ShowAttachment.Enabled = False
        SaveToDisk.Enabled = False
        DeleteAttachment.Enabled = False
        AddAttachment.Enabled = False
        SaveBusinessUnitAttribute.Enabled = False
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
        SaveJournal.Text = Application.Item(Session("Language") & " Save Journal Entry")
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntry.Text = Application.Item(Session("Language") & " Delete Entry")
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Text = ""
        JournalEntry.Enabled = False
        ' The attribute editing controls stay hidden until a record is chosen.
        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveBusinessUnitAttribute.Visible = False
        ClearAttribute.Visible = False
        DeleteAttribute.Visible = False
        DeleteAttribute.Text = "Delete Attribute"
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False
        AttributesButton.Enabled = False
        ' The attachment controls are likewise hidden along with their confirmation buttons.
        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False
        Attachments.Enabled = False
        ' Dropping the journal and attribute locks, the page index and the highlighted grid row
        ' makes the reloaded grid start fresh.
        Session.Remove("RecordLockBusinessUnitJournalEntryID")
        Session.Remove("RecordLockBusinessUnitAttributeID")
        Session.Remove("BusinessUnitPageIndex")
        Session.Remove("HighlightedBusinessUnitDatagridID")
        ' The redirect reloads the page, so it renders from the cleared session state rather than
        ' the current postback.
        Response.Redirect("BusinessUnit.aspx")
' An error lands here and ends the sub with no redirect, leaving whatever was cleared up to that
' point.
CatchException:
    End Sub

#End Region

End Class
