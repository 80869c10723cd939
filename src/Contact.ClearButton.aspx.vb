' Resets the contact page to a blank state and refills its pick lists, and starts the confirmation
' step for deleting a contact. The clear handler blanks the entry fields and clears the grid and
' selection. It then rebuilds the state, language, company, business unit, site, organization and
' department lists from ADODB recordsets returned by an "EasyAccess.biz" COM object, passing the
' session's login type, login ID and session ID to each call. Both handlers look up display text
' in Application by prefixing Session("Language") to an English key. Both report problems through
' ErrorMessage as a client-side VBScript MsgBox titled with Session("MsgBoxTitle").
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class Contact
    Inherits System.Web.UI.Page


    Private Sub ClearContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearContactButton.Click
        ' Errors are trapped only when Session("Tracing") is the string "False"; otherwise a
        ' failure propagates as an ordinary exception and the handler block below is not used.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' ClearContact runs first, and the fields are then reset explicitly here as well.
        ClearContact()

        Dim intloop As Integer
        Dim bizObject As Object
        Dim daContact As New ADODB.Recordset

        ContactID.Text = ""
        FirstName.Text = ""
        LastName.Text = ""
        Address.Text = ""
        City.Text = ""
        Country.Text = ""
        ZIP.Text = ""
        DBID.Text = ""
        Phone.Text = ""
        Fax.Text = ""
        Pager.Text = ""
        Email.Text = ""
        Notes.Text = ""
        ' A password-mode TextBox does not render its Text, so the value is cleared through the
        ' rendered "value" attribute instead.
        Password.Attributes("value") = ""
        Title.Text = ""
        Workstation.Text = ""
        Role.Text = ""
        ' The Application key is the session language followed by the English text, so a language
        ' value L reads the key L & " Contact Information".
        Label2.Text = Application(Session("Language") & " Contact Information")
        PageLabel1.Text = ""

        State.Items.Clear()
        ' The blank first entry leaves no state selected after the list is rebuilt.
        State.Items.Add(" ")
        CompanyDropDown.Items.Clear()
        BusinessUnitDropdown.Items.Clear()
        SiteDropDown.Items.Clear()
        OrganizationDropDown.Items.Clear()
        DepartmentDropDown.Items.Clear()

        SaveContactButton.Text = Application(Session("Language") & " Save")

        bizObject = CreateObject("EasyAccess.biz")
        daContact = bizObject.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The EOF test skips MoveFirst on an empty recordset, and Close below still runs in either
        ' case.
        If Not daContact.EOF Then
            daContact.MoveFirst()
            While Not daContact.EOF
                State.Items.Add(New ListItem(CStr(daContact.Fields("State").Value)))
                daContact.MoveNext()
            End While
        End If
        daContact.Close()
        bizObject = Nothing

        ' Languages are added only while the list is empty, so repeated clears do not duplicate
        ' them; "Español" is offered only when Session("Spanish") is True.
        If DefaultLanguage.Items.Count < 1 Then
            DefaultLanguage.Items.Add("")
            DefaultLanguage.Items.Add("English")
            DefaultLanguage.Items.Add("Français")
            If Session("Spanish") = True Then
                DefaultLanguage.Items.Add("Español")
            End If
        End If

        'Populate Company List here
        intloop = 1

        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        ' The filter "1=1" selects every company, ordered by name, with CompanyID as the item
        ' value.
        daContact = bizObject.EAGet("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not daContact.EOF Then
            daContact.MoveFirst()

            Do While Not daContact.EOF
                CompanyDropDown.Items.Add(daContact.Fields("CompanyName").Value)
                CompanyDropDown.Items(intloop).Text = CStr(daContact.Fields("CompanyName").Value)
                CompanyDropDown.Items(intloop).Value = CStr(daContact.Fields("CompanyID").Value)
                intloop = intloop + 1
                daContact.MoveNext()
            Loop
        End If
        daContact.Close()
        bizObject = Nothing

        BusinessUnitDropdown.Items.Clear()
        BusinessUnitDropdown.Items.Add(" ")
        BusinessUnitDropdown.Items(0).Text = " "
        ' The blank entry carries value 0 rather than an empty string, matching the 0-or-null
        ' parent IDs used in the queries below.
        BusinessUnitDropdown.Items(0).Value = 0

        ' Reset to 0 and incremented before each Add, so the first real row lands at index 1. Rows
        ' with a null name are skipped without incrementing, which keeps intloop pointing at the
        ' last appended item.
        intloop = 0

        bizObject = CreateObject("EasyAccess.biz")
        ' With no company chosen after a clear, only business units whose CompanyID is 0 or null
        ' are listed.
        daContact = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not daContact.EOF Then
            daContact.MoveFirst()
            While Not daContact.EOF
                If Not IsDBNull(daContact.Fields("BusinessUnitName").Value) Then
                    intloop = intloop + 1
                    BusinessUnitDropdown.Items.Add(daContact.Fields("BusinessUnitName").Value)
                    BusinessUnitDropdown.Items(intloop).Text = CStr(daContact.Fields("BusinessUnitName").Value)
                    BusinessUnitDropdown.Items(intloop).Value = CStr(daContact.Fields("BusinessUnitID").Value)
                End If
                daContact.MoveNext()
            End While
        End If
        daContact.Close()
        bizObject = Nothing
        If BusinessUnitDropdown.Items.Count < 1 Then
            BusinessUnitDropdown.Items.Add(New ListItem(" ", 0))
        End If

        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        SiteDropDown.Items(0).Value = 0

        intloop = 0

        bizObject = CreateObject("EasyAccess.biz")
        ' Sites are limited to those with neither a business unit nor a company, one level deeper
        ' than the business unit filter.
        daContact = bizObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not daContact.EOF Then
            daContact.MoveFirst()
            While Not daContact.EOF
                If Not IsDBNull(daContact.Fields("SiteName").Value) Then
                    intloop = intloop + 1
                    SiteDropDown.Items.Add(daContact.Fields("SiteName").Value)
                    SiteDropDown.Items(intloop).Text = CStr(daContact.Fields("SiteName").Value)
                    SiteDropDown.Items(intloop).Value = CStr(daContact.Fields("SiteID").Value)
                End If
                daContact.MoveNext()
            End While
        End If
        daContact.Close()
        bizObject = Nothing
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", 0))
        End If

        OrganizationDropDown.Items.Clear()
        OrganizationDropDown.Items.Add(" ")
        OrganizationDropDown.Items(0).Text = " "
        OrganizationDropDown.Items(0).Value = 0

        intloop = 0

        bizObject = CreateObject("EasyAccess.biz")
        ' Organizations must have no site, business unit or company; each level adds its parent's
        ' ID to the 0-or-null condition.
        daContact = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not daContact.EOF Then
            daContact.MoveFirst()
            While Not daContact.EOF
                If Not IsDBNull(daContact.Fields("OrganizationName").Value) Then
                    intloop = intloop + 1
                    OrganizationDropDown.Items.Add(daContact.Fields("OrganizationName").Value)
                    OrganizationDropDown.Items(intloop).Text = CStr(daContact.Fields("OrganizationName").Value)
                    OrganizationDropDown.Items(intloop).Value = CStr(daContact.Fields("OrganizationID").Value)
                End If
                daContact.MoveNext()
            End While
        End If
        daContact.Close()
        bizObject = Nothing
        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New ListItem(" ", 0))
        End If

        DepartmentDropDown.Items.Clear()
        DepartmentDropDown.Items.Add(" ")
        DepartmentDropDown.Items(0).Text = " "
        DepartmentDropDown.Items(0).Value = 0

        intloop = 0

        bizObject = CreateObject("EasyAccess.biz")
        ' Departments must have all four parent IDs unset, so only fully unassigned departments
        ' appear.
        daContact = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not daContact.EOF Then
            daContact.MoveFirst()
            While Not daContact.EOF
                If Not IsDBNull(daContact.Fields("DepartmentName").Value) Then
                    intloop = intloop + 1
                    DepartmentDropDown.Items.Add(daContact.Fields("DepartmentName").Value)
                    DepartmentDropDown.Items(intloop).Text = CStr(daContact.Fields("DepartmentName").Value)
                    DepartmentDropDown.Items(intloop).Value = CStr(daContact.Fields("DepartmentID").Value)
                End If
                daContact.MoveNext()
            End While
        End If
        daContact.Close()
        bizObject = Nothing
        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(New ListItem(" ", 0))
        End If

        'Clear Session Variables
        Session.Remove("RecordLockContactID")
        ' Removing these keys ensures that no contact stays highlighted or locked in the session
        ' once the form is cleared.
        Session.Remove("HighlightedContactID")
        Session.Remove("HighlightedContactDatagridID")

        ' Unbinding with a null source and returning to page 0 empties the grid. The match count
        ' is then blanked and selection is disabled until a new search fills the grid.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        NumFoundLabel.Text = ""
        SelectContact.Enabled = False

' Reached on normal completion as well. After a trapped error, every step after the failing one is
' skipped, any open recordset is closed and the error is shown.
Err_Handler:
        ' Err.Number is 0 when the code falls through normally, so this block runs only after a
        ' trapped error.
        If Err.Number <> 0 Then
            ' Close is called only on a recordset that is still open, because closing an already
            ' closed ADODB recordset raises another error inside the handler.
            If Not daContact Is Nothing AndAlso daContact.State <> ADODB.ObjectStateEnum.adStateClosed Then daContact.Close()
            bizObject = Nothing
            Session.Remove("RecordLockContactID")
            Session.Remove("HighlightedContactID")
            Session.Remove("HighlightedContactDatagridID")
            ' Double quotes in the description become apostrophes and CRLFs become spaces, so the
            ' text fits inside a single-line VBScript string literal.
            ErrorMessage.Text = "<script language=""vbscript"">" _
             & "MsgBox  "" " & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub DeleteContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteContactButton.Click

        ' An empty DBID means no contact is loaded, so nothing can be deleted.
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">" _
             & "MsgBox  "" " & Application(Session("Language") & " Please select a Contact to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ElseIf CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">" _
             & "MsgBox  "" " & Application(Session("Language") & " You do not have permission to Delete a Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' Nothing is deleted here. The button shows the localized "Are you sure?" prompt and
            ' is disabled, and the Yes and No controls are enabled for the next choice.
            DeleteContactButton.Text = Application(Session("Language") & " Are you sure?")
            DeleteContactButton.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If
    End Sub

End Class
