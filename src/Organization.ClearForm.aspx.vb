' Resets the organization page to an empty state and sends the browser back to Organization.aspx.
' It blanks the text fields, reloads the lookup drop-down lists from the EasyAccess.biz object,
' clears the session keys for grid selection, paging, search and record locks, and binds the grid
' to a search that matches no rows. It then disables or hides the detail controls. Each list load
' follows one pattern: create the object, fetch a recordset using the session's login type, login
' ID and session ID, read it to EOF, close it and release the object.
Imports System
Imports System.Data.OleDb 
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Web.UI.WebControls
Imports Biz.BizObjects

Partial Class f
    Inherits System.Web.UI.Page

    Public Sub ClearOrganization()

        ' Errors are trapped only when Tracing is exactly "False". With any other value, or none,
        ' errors are not caught here and pass up to the caller.
        If Session("Tracing") = "False" Then
		    On Error GoTo subError 
        End If

        ' This runs before the login check, so it also runs for an expired session that is about
        ' to be sent to Login.aspx.
        ClearDirtyData()

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        ' thisData is late bound, so its methods are resolved at run time. The New recordset is
        ' replaced by the first one the object returns, and the variable is reused for every list.
        Dim thisData As Object 
        Dim thisReader As New ADODB.Recordset 

        '** Clear page elements. 
        PageLabel1.Text = "" 
        NumFoundLabel.Text = ""
        Label1.Text = Application(Session("Language")&" Organization Information")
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

        '** Clear the drop down lists.
        CompanyDropDown.Items.Clear()
        ' The count is always zero right after Clear, so this block always runs and the list
        ' starts with a blank entry.
        If CompanyDropDown.Items.Count < 1 Then 
            CompanyDropDown.Items.Add(" ")

            '** Load the Company drop down list.
            thisData = CreateObject("EasyAccess.biz")
            ' Asks for CompanyID and CompanyName from Company with the condition "1=1", which is
            ' true for every row. It sorts by CompanyName and passes the caller's session
            ' identity.
            thisReader = thisData.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not thisReader.EOF Then 
                While Not thisReader.EOF
                    ' The name becomes the visible text and the ID the item value, so a selection
                    ' posts back the ID rather than the name.
                    CompanyDropDown.Items.Add(New ListItem(thisReader.Fields("CompanyName").Value, thisReader.Fields("CompanyID").Value ))
                    thisReader.MoveNext()
                End While
            End If
            ' The recordset is closed whether or not it returned any rows.
            thisReader.Close()
            thisData = Nothing
        End If

        BusinessUnitDropDown.Items.Clear()
        If BusinessUnitDropDown.Items.Count < 1 Then
            BusinessUnitDropDown.Items.Add(" ")
        End If

        SiteDropDown.Items.Clear()
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(" ")
        End If

        ' The Department and Contact lists are not cleared, so any existing items stay. A blank
        ' entry is added only when the list is already empty.
        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(" ")
        End If

        If ContactDropDown.Items.Count < 1 Then
            ContactDropDown.Items.Add(" ")
        End If

        '** Load the state drop down list.
        State.Items.Clear()
        State.Items.Add(" ")
        thisData = CreateObject("EasyAccess.biz")
        thisReader = thisData.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is skipped on an empty recordset because ADO raises an error when moving on an
        ' empty recordset.
        If Not thisReader.EOF Then
            thisReader.MoveFirst()
        End If
        While Not thisReader.EOF
            ' A ListItem built from text alone uses that text as its value too, so a state posts
            ' back as its own name.
            State.Items.Add(New ListItem(thisReader.Fields("State").Value))
            thisReader.MoveNext()
        End While
        thisReader.Close()
        thisData = Nothing

        '** Load the Status drop down list.
        Status.Items.Clear()
        Status.Items.Add(" ")
        thisData = CreateObject("EasyAccess.biz")
        thisReader = thisData.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not thisReader.EOF Then
            thisReader.MoveFirst()
        End If
        While Not thisReader.EOF
            ' Status, SLA, Category and Connectivity items are added as plain strings, so each
            ' item's text and value are the same.
            Status.Items.Add( thisReader.Fields("CompanyStatus").value)
            thisReader.MoveNext()
        End While
        thisReader.Close()
        thisData = Nothing

        '** Load the SLA drop down list.
        SLA.Items.Clear()
        SLA.Items.Add(" ")
        thisData = CreateObject("EasyAccess.biz")
        thisReader = thisData.getSLAShortList("Organization", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not thisReader.EOF Then
            thisReader.MoveFirst()
        End If
        While Not thisReader.EOF
            SLA.Items.Add( thisReader.Fields("SLAName").value)
            thisReader.MoveNext()
        End While
        thisReader.Close()
        thisData = Nothing

        '** Load the Category drop down list.
        Category.Items.Clear()
        Category.Items.Add(" ")
        thisData = CreateObject("EasyAccess.biz")
        thisReader = thisData.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not thisReader.EOF Then
            thisReader.MoveFirst()
        End If
        While Not thisReader.EOF
            Category.Items.Add( thisReader.Fields("CompanyCategory").value)
            thisReader.MoveNext()
        End While
        thisReader.Close()
        thisData = Nothing

        '** Load the Connectivity Drop down list.
        Connectivity.Items.Clear()
        Connectivity.Items.Add(" ")
        thisData = CreateObject("EasyAccess.biz")
        thisReader = thisData.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not thisReader.EOF Then
            thisReader.MoveFirst()
        End If
        While Not thisReader.EOF
            Connectivity.Items.Add( thisReader.Fields("Connectivity").value)
            thisReader.MoveNext()
        End While
        thisReader.Close()
        thisData = Nothing

        ' Captions are read from Application using the language as a prefix. For example, a
        ' Language of "English" reads the key "English Save".
        SaveCompany.Text = Application(Session("Language")&" Save")
        DeleteCompany.Text = Application(Session("Language")&" Delete")

        ' With no record loaded, Delete and its Yes/No confirmation buttons stay disabled.
        DeleteCompany.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

		'**Clear highlighted datagrid item if any.
		Session.Remove("HighlightedOrganizationDatagridID")
		Session.Remove("OrganizationDatagridType")
		'** Clear datagrid
        Session.Add("OrganizationDatagridType", "Clear") 
        Session.Remove("RecordLockOrganizationAttributeID")
		Session.Remove("OrganizationPageIndex") 
        Session.Remove("RecordLockOrganizationID")
		'** Make sure no data displayed in datagrid
		Session.Remove("OrganizationSearchCriteria")
		' "1=2" is false for every row, so the bound grid shows no records and no page count.
		Session.Add("OrganizationSearchCriteria", "1=2")
		'** Bind data.
        BindData(Session("OrganizationDatagridType"))
		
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
        SaveJournal.Text = Application(Session("Language")&" Save Journal Entry")
        ' The journal controls stay visible but disabled, while the attribute and attachment
        ' controls below are hidden completely.
        JournalEntry.Visible = True
        SaveJournal.Visible = True
        DeleteJournalEntry.Visible = True
        DeleteJournalEntry.Enabled = False
        DeleteJournalEntryYes.Visible = True
        DeleteJournalEntryNo.Visible = True
        JournalEntriesButton.Enabled = False
        JournalEntry.Enabled = False
        JournalEntry.Text = ""
        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible=False
        CreateNewAttributeLabel.Visible=False
        AttributesList.Visible=False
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
        Session.Remove("RecordLockOrganizationJournalEntryID")
        Session.Remove("RecordLockOrganizationAttributeID")

        ' Response.Redirect ends the request by raising ThreadAbortException. When trapping is on,
        ' that exception jumps to subError.
        Response.Redirect("Organization.aspx")

' A caught error lands here and leaves the sub without redirecting, and any steps already done
' stay in effect. A message on the page tells the user the reset did not finish.
subError: 
        ' A ThreadAbortException comes from the redirects above, not from a real failure, so no
        ' message is shown for it.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' This writes a client-side VBScript MsgBox into the page, with the session's
            ' MsgBoxTitle placed inside the quoted title argument.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The organization form could not be cleared. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
