' Fills a contact form from a directory lookup and keeps the chosen directory settings in session
' state for later requests. On the first visit it loads the state and data-source lists through a
' late-bound business COM object. On each postback it reads the selected data source's settings
' back into session. On the first load it reads the record-locked contact's attributes from the
' directory through the ADSI OLE DB provider. It then restores the grid's saved page and
' selection, binds the grid, and enables the action buttons to match.
Imports System.Data.SqlClient
Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Runs in a fixed order on every request: locale, login check, list filling, settings refresh,
    ''' directory read, then grid binding and button state. The settings refresh comes before the
    ''' directory read because the read uses the session values that the refresh sets.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bizObject As Object
        ' The local error handler is turned on only when the Tracing session value is "False".
        ' Otherwise runtime errors go up to the normal ASP.NET error handling.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Applies the stored culture only when a nonzero LCID was saved in session.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ErrorMessage.Text = ""

        ' On a postback this text may be replaced further down by the target of the selected data
        ' source.
        Label2.Text = "Searching " & Session("LDAPTarget")
        ' Response.Redirect ends the request by raising ThreadAbortException, which the error
        ' handler below deliberately does not report.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If
        ' Stores the referring page as the return target only on a first load and only when the
        ' referrer does not contain "Contact.aspx". A referrer ending in "Incident.aspx" is
        ' stored, while ".../LDAPContact.aspx" also matches the substring and is skipped. InStr
        ' returns 0 when there is no match, hence the test for less than 1.
        If Not Page.IsPostBack AndAlso Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "Contact.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        'Set tooltips
        ContactID.ToolTip = "Please enter the ContactID"
        FirstName.ToolTip = "Please enter the Contact's First Name"
        LastName.ToolTip = "Please enter the Contact's Last Name"
        Address.ToolTip = "Please enter the Contact's Address"
        City.ToolTip = "Please enter the Contact's City"
        State.ToolTip = "Please enter the Contact's State or Province"
        Country.ToolTip = "Please enter the Contact's Country"
        ZIP.ToolTip = "Please enter the Contact's Zip or Postal Code"
        Phone.ToolTip = "Please enter the Contact's Phone"
        Fax.ToolTip = "Please enter the Contact's Fax"
        Email.ToolTip = "Please enter the Contact's E-Mail"
        Pager.ToolTip = "Please enter the Contact's Pager"
        Workstation.ToolTip = "Please enter the Contact's Workstation number"
        Password.ToolTip = "Please enter the Contact's Password, used for logging into EasyAccessHelpDesk"
        Role.ToolTip = "Please enter the Contact's Role"
        Title.ToolTip = "Please enter the Contact's Title"
        SLA.ToolTip = "Please enter the Contact's Service Level Agreement"
        SaveContactButton.ToolTip = "Click here to Save the Contact information"
        DeleteContactButton.ToolTip = "Click here to Delete the current Contact"
        SearchContactButton.ToolTip = "Click here to Search for Contacts. Open Searches are not allowed, fill in at least one field."
        ClearContactButton.ToolTip = "Click here to clear the Contact information "
        Notes.ToolTip = "Please enter Notes or Comments about the Contact"
        Noteslabel.ToolTip = "Please enter Notes or Comments about the Contact"
        DBID.ToolTip = "Unique database identifier for the Contact"
        ContactIDLabel.ToolTip = "Please enter the ContactID"
        CompanyLabel.ToolTip = "Please enter the Contact's Company"
        CompanyDropDown.ToolTip = "Please select the Company the Contact Belongs to"
        FirstNameLabel.ToolTip = "Please enter the Contact's First Name"
        LastNameLabe.ToolTip = "Please enter the Contact's Last Name"
        AddressLabel.ToolTip = "Please enter the Contact's Address"
        CityLabel.ToolTip = "Please enter the Contact's City"
        StateProvLabel.ToolTip = "Please enter the Contact's State or Province"
        CountryLabel.ToolTip = "Please enter the Contact's Country"
        ZipLabel.ToolTip = "Please enter the Contact's Zip or Postal Code"
        PhoneLabel.ToolTip = "Please enter the Contact's Phone"
        FaxLabel.ToolTip = "Please enter the Contact's Fax"
        EMailLabel.ToolTip = "Please enter the Contact's E-Mail"
        PagerLabel.ToolTip = "Please enter the Contact's Pager"
        Workstationlabel.ToolTip = "Please enter the Contact's Workstation"
        PasswordLabel.ToolTip = "Please enter the Contact's Password"
        RoleLbel.ToolTip = "Please enter the Contact's Role"
        TitleLabel.ToolTip = "Please enter the Contact's Title"
        Label1.ToolTip = "Please "
        DBIDLabel.ToolTip = "Please "


        ' The back link appears only when an incident id was saved for record locking.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            GoBack.Visible = True
            GoBack.Text = "Back to Incident " & Session("RecordLockIncidentID")
        End If
        Dim rs As New ADODB.Recordset
        Dim iCount As Integer
        'Load the State DropDownList
        If State.Items.Count < 1 Then
            ' The blank first item is more than padding: the directory read below writes the
            ' contact's state into its text.
            State.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do While Not rs.EOF
                ' Item text joins both columns and the value keeps only the short name. For
                ' example, ShortName "TX" and State "Texas" give the text "TX - Texas" and the
                ' value "TX".
                State.Items.Add(New ListItem(CStr(rs.Fields("ShortName").Value & " - " & rs.Fields("State").Value), CStr(rs.Fields("ShortName").Value)))
                rs.MoveNext()
            Loop
            rs.Close()
            bizObject = Nothing
        End If

        'Load the SLA DropDownList
        If SLA.Items.Count < 1 Then
            ' Only a blank entry is added to this list here.
            SLA.Items.Add(" ")
        End If

        'Load the DataSources DropDownList
        If DataSources.Items.Count < 1 Then
            've komponent prije na ovaj nacin...
            bizObject = CreateObject("EasyAccess.biz")
            ' Requests the target and server columns of LDAPSettings for every row (the "1=1"
            ' condition), at most 1000 rows, ordered by target.
            rs = bizObject.EAGet("LDAPSettings", "LDAPTarget, LDAPServer", "1=1", 1000, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            '...a ne s tim "CreateObject".
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While (Not rs.EOF)
                If Not IsDBNull(rs.Fields("LDAPServer").Value) Then DataSources.Items.Add(New ListItem(CStr(rs.Fields("LDAPTarget").Value), CStr(rs.Fields("LDAPServer").Value)))
                rs.MoveNext()
            End While
            rs.Close()
            bizObject = Nothing
        End If

        ' Re-reads the full settings, including credentials, for the selected server on every
        ' postback, so the session always follows the current dropdown choice.
        If Page.IsPostBack AndAlso DataSources.SelectedItem IsNot Nothing Then
            'Get Configuration information
            bizObject = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled so the value stays inside its SQL literal. For example,
            ' O'Hara becomes O''Hara.
            rs = bizObject.EAGet("LDAPSettings", "LDAPTarget, LDAPServer, LDAPUser, LDAPPassword", "LDAPServer = '" & Replace(DataSources.SelectedItem.Value, "'", "''") & "'", 1, "LDAPTarget Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' When no row matches, the previous session settings stay in place.
            If rs.EOF Then
                rs.Close()
                bizObject = Nothing
            Else
                rs.MoveFirst()
                Session.Remove("LDAPServer")
                ' These session values supply the server, credentials and label used by the
                ' directory lookup.
                Session.Add("LDAPServer", rs.Fields("LDAPServer").Value)
                Session.Remove("LDAPTarget")
                Session.Add("LDAPTarget", rs.Fields("LDAPTarget").Value)
                Label2.Text = "Searching " & rs.Fields("LDAPTarget").Value


                Session.Remove("LDAPUser")
                Session.Add("LDAPUser", rs.Fields("LDAPUser").Value)
                Session.Remove("LDAPPassword")
                Session.Add("LDAPPassword", rs.Fields("LDAPPassword").Value)
                Session.Remove("LDAPDescription")
                Session.Add("LDAPDescription", rs.Fields("LDAPTarget").Value)
                rs.Close()
                bizObject = Nothing
            End If
        End If
        SetLoginView()
        Dim vContact_Id
        If Not IsNothing(Session("RecordlockLDAPContactID")) Then
            vContact_Id = Session("RecordlockLDAPContactID")
        End If


        ' The directory read happens only on a first load, so user edits made on a postback are
        ' not overwritten.
        If vContact_Id IsNot Nothing And Not Page.IsPostBack Then
            Dim db
            Dim LDAPQuery As String
            ' Opens the ADSI OLE DB provider with the stored directory credentials and asks for
            ' the password to be encrypted.
            db = CreateObject("AdoDb.Connection")
            With db
                .Provider = "ADsDSOObject"
                .Properties("User ID") = Session("LDAPUser")
                .Properties("Password") = Session("LDAPPassword")
                .Properties("Encrypt Password") = True
                .Open("ADs Provider")
            End With
            'Escape the filter value
            Dim vFilterValue As String = Replace(Replace(Replace(Replace(CStr(vContact_Id), "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29")
            If InStr(Session("LDAPServer"), "GC://") > 0 Then ' Cant specify a serverName
                LDAPQuery = "<" & Session("LDAPServer") & ">;(cn=" & vFilterValue & _
                ");sAMAccountName,cn,st,sn,l,postalCode,streetAddress,givenname,telephoneNumber,mail,company,co,title,st,department,facsimileTelephoneNumber,info,physicalDeliveryOfficeName" & _
                                ";subtree"
            Else
                LDAPQuery = "<LDAP://" & Session("LDAPServer") & ">;(cn=" & vFilterValue & _
                ");sAMAccountName,cn,st,sn,l,postalCode,streetAddress,givenname,telephoneNumber,mail,company,co,title,st,department,facsimileTelephoneNumber,info,physicalDeliveryOfficeName" & _
                                ";subtree"
            End If
            ' Only the first matching entry fills the form.
            rs = db.Execute(LDAPQuery)
            If Not rs.EOF Then
                rs.MoveFirst()

                If Not IsDBNull(rs.Fields("sn").Value) Then LastName.Text = rs.Fields("sn").Value
                If Not IsDBNull(rs.Fields("givenname").Value) Then FirstName.Text = rs.Fields("givenname").Value
                If Not IsDBNull(rs.Fields("sAMAccountName").Value) Then ContactID.Text = rs.Fields("sAMAccountName").Value
                ' Title first receives cn, and the title attribute replaces it below when that
                ' attribute is not null.
                If Not IsDBNull(rs.Fields("cn").Value) Then Title.Text = rs.Fields("cn").Value
                If Not IsDBNull(rs.Fields("telephoneNumber").Value) Then Phone.Text = rs.Fields("telephoneNumber").Value
                If Not IsDBNull(rs.Fields("streetAddress").Value) Then Address.Text = rs.Fields("streetAddress").Value
                If Not IsDBNull(rs.Fields("l").Value) Then City.Text = rs.Fields("l").Value
                If Not IsDBNull(rs.Fields("postalCode").Value) Then ZIP.Text = rs.Fields("postalCode").Value
                If Not IsDBNull(rs.Fields("mail").Value) Then Email.Text = rs.Fields("mail").Value
                If Not IsDBNull(rs.Fields("company").Value) Then Company.Text = rs.Fields("company").Value
                If Not IsDBNull(rs.Fields("co").Value) Then Country.Text = rs.Fields("co").Value
                If Not IsDBNull(rs.Fields("title").Value) Then Title.Text = rs.Fields("title").Value
                If Not IsDBNull(rs.Fields("department").Value) Then Department.Text = rs.Fields("department").Value
                ' The state is shown by rewriting the text of the blank first item rather than by
                ' matching one of the loaded state values.
                If Not IsDBNull(rs.Fields("st").Value) Then
                    State.Items(0).Text = rs.Fields("st").Value
                    State.SelectedIndex = 0
                End If

                If Not IsDBNull(rs.Fields("facsimileTelephoneNumber").Value) Then Fax.Text = rs.Fields("facsimileTelephoneNumber").Value
                If Not IsDBNull(rs.Fields("info").Value) Then Notes.Text = rs.Fields("info").Value
                If Not IsDBNull(rs.Fields("physicalDeliveryOfficeName").Value) Then Office.Text = rs.Fields("physicalDeliveryOfficeName").Value
            End If
            rs.Close()
            db.close()
        End If
        ' The flag is added only once and is never reset by this method.
        If Not Page.IsPostBack And IsNothing(Session("ContactInitialLoad")) Then
            Session.Add("ContactInitialLoad", False)
        End If
        ' Puts in a default cn filter when none is saved, so the key always holds a filter string
        ' before the grid is bound.
        If IsNothing(Session("LDAPContactSearchCriteria")) Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(cn=xxxxxxxxxxxxxxx)")
        End If
        'Keep the DataGrid PageIndex
        If Not IsNothing(Session("LDAPContactPageIndex")) Then
            ' The page index must be set before BindData so that the binding produces the saved
            ' page.
            DataGrid1.CurrentPageIndex = Session("LDAPContactPageIndex")
        End If
        'End Keep the DataGrid PageIndex
        BindData()
        'Keep the DataGrid SelectedIndex
        If Not IsNothing(Session("HighlightedLDAPContactID")) Then
            ' The selection is restored after binding, because SelectedItem refers to a row that
            ' exists only once the grid has items.
            DataGrid1.SelectedIndex = Session("HighlightedLDAPContactID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
            'End Keep the DataGrid SelectedIndex
            SelectContact.Enabled = True
            SaveContactButton.Enabled = True
            ' Administrators can also save as an agent whenever a contact is highlighted.
            If Session("IsAdmin") = True Then
                SaveAgent.Enabled = True
            End If
            SelectContactForChange.Enabled = True
            SelectContactForTask.Enabled = True
        Else
            SelectContact.Enabled = False
            SelectContactForChange.Enabled = False
            SelectContactForTask.Enabled = False
            SaveContactButton.Enabled = False
            SaveAgent.Enabled = False
        End If
        ' This repeats the admin check so that SaveAgent stays enabled for administrators even
        ' when the branch above disabled it.
        If Session("IsAdmin") = True Then
            SaveAgent.Enabled = True
        End If
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub

' Target of On Error. Reaching it ends the load and shows the error message.
PageError:
        ' Redirect aborts are skipped. For other errors, quotes are doubled and line breaks are
        ' flattened so the message fits inside a one-line VBScript string for the MsgBox.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Moves to the search page.
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Moves to the standard contact page.
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Moves to the incident page.
        Response.Redirect("Incident.aspx")

    End Sub

End Class
