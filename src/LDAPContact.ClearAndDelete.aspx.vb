' Code-behind handlers for the LDAP contact page: clearing the form, a two-step contact delete,
' and filling address fields from a chosen company. Each handler creates the EasyAccess.biz COM
' object through CreateObject, reads ADODB recordsets from it, and closes each recordset and drops
' the object before the next query. Delete needs three clicks in order: DeleteContactButton arms
' Yes and No, then Yes deletes or No cancels, and each path restores the delete button. Session
' values such as LoginType, LoginID, MsgBoxTitle, the LDAP settings and the search criteria are
' shared across requests.
Imports System
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Empties every field, reloads the State, SLA and Company lists, and resets the grid and LDAP
    ''' session settings, then redirects back to LDAPContact.aspx so the page reloads in its cleared
    ''' state.
    ''' </summary>
    Private Sub ClearContactButton_Click( _
      ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles ClearContactButton.Click

        ' The error jump is installed only when Session("Tracing") equals "False"; otherwise
        ' errors propagate to ASP.NET and stop the request.
        If Session("Tracing") = "False" Then
            On Error GoTo CatchExceptionNow
        End If

        Dim t As Integer
        Dim bizObject As Object
        Dim rs As New ADODB.Recordset

        Company.Text = ""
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
        Password.Text = ""
        Title.Text = ""
        Workstation.Text = ""
        Role.Text = ""
        Department.Text = ""
        Office.Text = ""
        TraderID.Text = ""
        Aliasfield.Text = ""
        ' Item 0 is a blank placeholder, so the lists start with no real choice selected;
        ' CompanyDropDown_SelectedIndexChanged later writes company values into this slot.
        State.Items.Clear()
        State.Items.Add(" ")
        SaveContactButton.Text = "Save Contact"

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' On an empty recordset the list keeps only the blank item; otherwise each row adds text
        ' like "ShortName - State" with ShortName as the value.
        If rs.EOF Then
        Else
            rs.MoveFirst()
            While Not rs.EOF
                State.Items.Add(New ListItem(rs.Fields("ShortName").Value & " - " & rs.Fields("State").Value, rs.Fields("ShortName").Value))
                rs.MoveNext()
            End While
        End If
        rs.Close()
        bizObject = Nothing

        SLA.Items.Clear()
        SLA.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getSLAShortList("Contact", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The While condition handles an empty recordset on its own, so no separate EOF test is
        ' needed here.
        While Not rs.EOF
            SLA.Items.Add(rs.Fields("SLAName").Value)
            rs.MoveNext()
        End While
        rs.Close()
        bizObject = Nothing

        'Populate the Companydropdown combo box on the EditContact form.
        t = 1
        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("Company", "*", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            While Not rs.EOF
                CompanyDropDown.Items.Add(rs.Fields("CompanyName").Value)
                ' Each company's text is its name and its value is its CompanyID, e.g. the first
                ' row becomes item 1. The selection handler parses this value as a Long.
                CompanyDropDown.Items(t).Text = rs.Fields("CompanyName").Value
                CompanyDropDown.Items(t).Value = rs.Fields("CompanyID").Value
                t = t + 1
                rs.MoveNext()
            End While
        End If
        rs.Close()
        bizObject = Nothing

        ' The stored contact password becomes an empty string, and the record lock key is removed.
        Session.Remove("ContactPassword")
        Session.Add("ContactPassword", "")
        Session.Remove("RecordlockLDAPContactID")

        DataGrid1.DataSource = Nothing
        ' Resetting the page index keeps a later bind from starting on a page past the end of a
        ' smaller result.
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        NumFoundLabel.Text = ""

        ' The select buttons are disabled because the form no longer shows a contact.
        SelectContact.Enabled = False
        SelectContactForChange.Enabled = False
        SelectContactForTask.Enabled = False

        ' The first data source is selected, and its text becomes LDAPDescription. If a settings
        ' row is found below, that value is overwritten with LDAPTarget.
        If DataSources.Items.Count > 0 Then
            DataSources.SelectedIndex = 0
            Session.Remove("LDAPDescription")
            Session.Add("LDAPDescription", DataSources.SelectedItem.Text)
        End If


        Dim SQLLDAPTarget As String
        Dim SQLLDAPServer As String

        Dim rsConfig As New ADODB.Recordset

        Dim ResponseObject As Object = CreateObject("EasyAccess.biz")
        ' The LDAPServer filter is built from the selected data source's value, with single quotes
        ' doubled so the value stays a single SQL string literal.
        rsConfig = ResponseObject.EAGet("LDAPSettings", "LDAPTarget, LDAPServer, LDAPUser, LDAPPassword", "LDAPServer = '" & Replace(DataSources.SelectedItem.Value, "'", "''") & "'", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no matching settings row, the LDAP session values keep whatever they held before
        ' this click.
        If rsConfig.EOF Then
            rsConfig.Close()
            ResponseObject = Nothing
            'There is no entry in the LDAPSettings table from the Company table in the database.
        Else
            ' The server, target, user and password from the settings row are copied into session,
            ' and Label2 shows the target being searched.
            rsConfig.MoveFirst()
            SQLLDAPServer = rsConfig.Fields("LDAPServer").Value
            Session.Remove("LDAPServer")
            Session.Add("LDAPServer", rsConfig.Fields("LDAPServer").Value)

            SQLLDAPTarget = rsConfig.Fields("LDAPTarget").Value
            Session.Remove("LDAPTarget")
            Session.Add("LDAPTarget", rsConfig.Fields("LDAPTarget").Value)
            Label2.Text = "Searching " & rsConfig.Fields("LDAPTarget").Value

            Session.Remove("LDAPUser")
            Session.Add("LDAPUser", rsConfig.Fields("LDAPUser").Value)

            Session.Remove("LDAPPassword")
            Session.Add("LDAPPassword", rsConfig.Fields("LDAPPassword").Value)

            Session.Remove("LDAPDescription")
            Session.Add("LDAPDescription", rsConfig.Fields("LDAPTarget").Value)

            rsConfig.Close()
            ResponseObject = Nothing
        End If

        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("LDAPContactSearchCriteria")
        ' The search criteria become this fixed filter string, and the highlighted contact is
        ' forgotten before the redirect.
        Session.Add("LDAPContactSearchCriteria", "(cn=xxxxxxxx)")

        Response.Redirect("LDAPContact.aspx")

CatchExceptionNow:

    End Sub

    ''' <summary>
    ''' First step of the delete. It refuses when DBID is empty or when the user lacks Delete
    ''' permission on Contact, and shows a client-side VBScript MsgBox titled from MsgBoxTitle.
    ''' Otherwise it turns the delete button into a disabled "Are you sure?" prompt and enables Yes
    ''' and No.
    ''' </summary>
    Private Sub DeleteContactButton_Click( _
      ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles DeleteContactButton.Click

        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select a Contact to Delete.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Confirm that they really want to delete this customer.
        'Show the Yes and No buttons first time through.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to Delete a Contact.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteContactButton.Text = "Are you sure?"
        DeleteContactButton.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    ''' <summary>
    ''' Fills the address, State and SLA fields from the company chosen in CompanyDropDown, looked
    ''' up by its CompanyID value.
    ''' </summary>
    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDown.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo CatchExceptionNow
        End If

        Dim CompanyIDSearchSQL As String
        Dim rs As New ADODB.Recordset

        ' The blank placeholder item has the value " ", so choosing it leaves the fields
        ' unchanged.
        If CompanyDropDown.SelectedItem.Value = " " Then
            Exit Sub
        End If

        CompanyIDSearchSQL = Replace(CompanyDropDown.SelectedItem.Value, "'", "''")

        Dim CompanyIDNumber As Long
        ' Only a value that parses as a Long reaches the query, and it is inserted as a number.
        If Not Long.TryParse(CompanyIDSearchSQL, CompanyIDNumber) Then
            Exit Sub
        End If

        Dim ResponseObject As Object
        ResponseObject = CreateObject("EasyAccess.biz")
        rs = ResponseObject.EAGet("Company", "*", "CompanyID = " & CompanyIDNumber.ToString() & "", 99999, "CompanyID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            rs.Close()
            ResponseObject = Nothing
            Exit Sub
        End If

        Address.Text = rs.Fields("StreetAddress").Value
        City.Text = rs.Fields("City").Value
        ' The company's StateProv overwrites the placeholder at index 0 for both text and value,
        ' and that item is selected. For example, "TX" becomes item 0's text and value whether or
        ' not a "TX - ..." item exists. SLA item 0 gets the same treatment with SLAName.
        State.Items(0).Text = rs.Fields("StateProv").Value
        State.Items(0).Value = rs.Fields("StateProv").Value
        State.SelectedIndex = 0
        Country.Text = rs.Fields("Country").Value
        ZIP.Text = rs.Fields("PCode").Value
        SLA.Items(0).Text = rs.Fields("SLAName").Value
        SLA.SelectedIndex = 0

        rs.Close()
        ResponseObject = Nothing

CatchExceptionNow:

    End Sub

    ''' <summary>
    ''' Second step of the delete. It checks permission again, deletes the contact whose ContactID
    ''' is shown, then clears the form and rebuilds the State, SLA and Company lists in the same way
    ''' as ClearContactButton_Click.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click

        'If the customer said Yes then delete this customer
        If Session("Tracing") = "False" Then
            On Error GoTo CatchExceptionNow
        End If

        Dim s As Object
        Dim strContactID As String
        Dim bizObject As Object
        Dim rs As New ADODB.Recordset

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" You do not have permission to Delete a Contact. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strContactID = ContactID.Text
        bizObject = CreateObject("EasyAccess.biz")
        ' The delete key is ContactID.Text, while DeleteContactButton_Click tested DBID.Text, so
        ' both fields must be filled from the same selected contact.
        s = bizObject.deleteContact(strContactID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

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
        Password.Text = ""
        Title.Text = ""
        Workstation.Text = ""
        Role.Text = ""
        Department.Text = ""
        Office.Text = ""
        TraderID.Text = ""
        Aliasfield.Text = ""
        SaveContactButton.Text = "Save Contact"
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            BindData()
        Else
            BindData()
        End If

        State.Items.Clear()
        State.Items.Add(" ")
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            While Not rs.EOF
                State.Items.Add(New ListItem(rs.Fields("ShortName").Value & " - " & rs.Fields("State").Value, rs.Fields("ShortName").Value))
                rs.MoveNext()
            End While
        End If
        rs.Close()
        bizObject = Nothing

        SLA.Items.Clear()
        SLA.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        ' This list is requested with "Contact", as in ClearContactButton_Click.
        rs = bizObject.getSLAShortList("Contact", Session("LoginType"), Session("LoginID"), Session.SessionID)
        While Not rs.EOF
            SLA.Items.Add(rs.Fields("SLAName").Value)
            rs.MoveNext()
        End While
        rs.Close()
        bizObject = Nothing

        'Populate the Companydropdown combo box on the EditContact form.
        Dim t As Integer
        t = 1
        CompanyDropDown.Items.Clear()
        CompanyDropDown.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("Company", "*", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The loop's own EOF test covers an empty Company recordset.
        If Not rs.EOF Then rs.MoveFirst()
        While Not rs.EOF
            CompanyDropDown.Items.Add(rs.Fields("CompanyName").Value)
            CompanyDropDown.Items(t).Text = rs.Fields("CompanyName").Value
            CompanyDropDown.Items(t).Value = rs.Fields("CompanyID").Value
            t = t + 1
            rs.MoveNext()
        End While
        rs.Close()
        bizObject = Nothing

        SelectContact.Enabled = False
        SelectContactForChange.Enabled = False
        SelectContactForTask.Enabled = False

CatchExceptionNow:

        ' Both a completed delete and a trapped error reach this label, so either way the delete
        ' button is restored and Yes and No are disabled.
        DeleteContactButton.Text = "Delete Contact"
        DeleteContactButton.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    ''' <summary>
    ''' Cancels the pending delete by returning the three buttons to their initial state, without
    ''' contacting the business object.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        'If the customer said No then do NOT delete this customer
        DeleteContactButton.Text = "Delete Contact"
        DeleteContactButton.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

End Class
