Imports System.Environment
Imports Microsoft


Partial Public Class Software
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    'Copied to Publisher
    'Copied to PublisherContact
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Redirect to Company Associated to Selected Support 
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************  
        'Copied to Company Code
        If Trim(Support.SelectedItem.Text) <> "" Then
            ' Each session key is removed before it is added, so only the value written here
            ' remains.
            Session.Remove("CompanySearchCriteria")
            ' Doubling single quotes keeps the company name inside the SQL string literal; for
            ' example, O'Brien becomes O''Brien. The % on both sides matches the name anywhere in
            ' CompanyName.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Support.SelectedItem.Text, "'", "''") & "%'")
        Else
            Session.Remove("CompanySearchCriteria")
            ' An always-true condition, so a blank selection lists every company.
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        'Remove Datagrid Type
        Session.Remove("CompanyDatagridType")
        'Add Datagrid Type
        Session.Add("CompanyDatagridType", "Company")
        'Remove Highlighted Record
        Session.Remove("HighlightedCompanyDatagridID")
        'Remove Page Index
        Session.Remove("CompanyPageIndex")
        'Remove Initial Loading
        Session.Remove("CompanyInitialLoad")
        'Not First Initial Loading
        Session.Add("CompanyInitialLoad", False)
        'Save or Discard Record Prompt
        SaveDirtyData()
        'Redirect Auto Search If Not Clean
        Response.Redirect("Company.aspx")
' When Tracing is "False", runtime errors jump here and the handler ends without any message.
' Otherwise errors propagate to the caller.
Handler:
    End Sub

    'Copied to Support
    'Copied to SupportContact
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Redirect to Company Associated to Selected Publisher 
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************  
        'Check User Permissions First.
        Dim permitted As Boolean = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") ' Update Permissions Flag  
        ' The permission check runs before any session key is touched. A denied user therefore
        ' keeps their existing search state.
        If permitted = False Then
            ' The message text is looked up in application state by the session language plus this
            ' sentence. It is shown through a client-side VBScript MsgBox. Exit Sub leaves every
            ' session key unchanged.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Copied From Company Code
        If Trim(Publisher.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            ' The same criteria format as the Support button, so the company page sees a publisher
            ' the same way as any company name.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Publisher.SelectedItem.Text, "'", "''") & "%'")
        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        'Remove Datagrid Type
        Session.Remove("CompanyDatagridType")
        'Add Datagrid Type
        Session.Add("CompanyDatagridType", "Company")
        'Remove Highlighted Record
        Session.Remove("HighlightedCompanyDatagridID")
        'Remove Page Index
        Session.Remove("CompanyPageIndex")
        'Remove Initial Loading
        Session.Remove("CompanyInitialLoad")
        'Not First Initial Loading
        Session.Add("CompanyInitialLoad", False)
        'Save or Discard Record Prompt
        SaveDirtyData()
        'Redirect Auto Search If Not Clean
        Response.Redirect("Company.aspx")
Handler:
    End Sub

    'Copied to Support
    'Copied to SupportContact
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Redirect to Company Associated to Selected Reseller 
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************  
        'Check User Permissions First.
        Dim permitted As Boolean = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") ' Update Permissions Flag  
        If permitted = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Copied From Company Code
        If Trim(Reseller.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            ' The reseller name is quoted the same way as the publisher and support names before
            ' it goes into the SQL criteria.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Reseller.SelectedItem.Text, "'", "''") & "%'")
        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        'Remove Datagrid Type
        Session.Remove("CompanyDatagridType")
        'Add Datagrid Type
        Session.Add("CompanyDatagridType", "Company")
        'Remove Highlighted Record
        Session.Remove("HighlightedCompanyDatagridID")
        'Remove Page Index
        Session.Remove("CompanyPageIndex")
        'Remove Initial Loading
        Session.Remove("CompanyInitialLoad")
        'Not First Initial Loading
        Session.Add("CompanyInitialLoad", False)
        'Save or Discard Record Prompt
        SaveDirtyData()
        'Redirect Auto Search If Not Clean
        Response.Redirect("Company.aspx")
Handler:
    End Sub

    'Copied to Support
    'Copied to ContactSupport
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'Commit Rule to Redirect to Selected Contact
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************ 
        'Check User Permissions First.
        Dim permitted As Boolean = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") ' Update Permissions Flag  
        If permitted = False Then
            ' Same denied-permission path as the company buttons. SaveDirtyData is not reached, so
            ' unsaved data is neither saved nor discarded.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Save or Discard Record Prompt
        SaveDirtyData()
        'LINK TO CONTACT DETAILS FROM Publisher FIELD ************************************
        If Not IsNothing(PublisherContact.SelectedItem) Then
            ' A blank or space-only value skips the lookup and session setup. The page still
            ' redirects below with whatever contact criteria the session already holds.
            If Trim(PublisherContact.SelectedItem.Value) <> "" Then
                Dim EAccess As Object, EA_DS As DataSet
                Dim EA_Row As DataRow
                'Remove Highlighted Record
                Session.Remove("HighlightedContactDatagridID")
                'Remove Page Index
                Session.Remove("ContactPageIndex")
                'Build Datagrid Type - Retrieve Data - Build Datagrid
                'Remove Datagrid Type
                Session.Remove("ContactDatagridType")
                'Add Datagrid Type
                Session.Add("ContactDatagridType", "Contact")
                'Build WHERE Clause
                'Remove any existing contact search criteria
                Session.Remove("ContactSearchCriteria")
                'Get Value of Contact ID Only
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(PublisherContact.SelectedItem.Text, "'", "''") & "'")
                'Create Contact Redirect Flag                            
                Session.Remove("ContactRedirect")
                ' This flag is set before the lookup. It stays set even if no matching contact row
                ' is found.
                Session.Add("ContactRedirect", "True")
                'Modifications for Version 3.0.0.0
                'Get Data from Contact_ID Field of Contact Table
                EAccess = CreateObject("BizClass.NET")

                '************************************************************
                'Event Mapping
                'DLL Name    :EasyAccess
                'Class Name  :EasyAccessNet
                'Method Name :EAGet
                'New DLL Name    :EACache
                'New Class Name  :EACrudNet
                '************************************************************   
                EA_DS = EAccess.EAGet("Contact", "Contact_ID", "ContactID = '" & _
                    Replace(PublisherContact.SelectedItem.Text, "'", "''") & "'", 9999, _
                    "Contact_ID Asc", Session("LoginType"), Session("LoginID"),
                     Session.SessionID)
                ' Only the first matching row is used. If no row matches, any RecordLockContactID
                ' already in the session is left unchanged.
                If EA_DS.Tables(0).Rows.Count > 0 Then
                    EA_Row = EA_DS.Tables(0).Rows(0)
                    'Create Record Lock 
                    Session.Remove("RecordLockContactID")
                    ' The Contact_ID from the lookup, rather than the ContactID text, is what the
                    ' record lock is keyed on.
                    Session.Add("RecordLockContactID", EA_Row.Item("Contact_ID").ToString)
                End If
                ' The lookup result is only needed for the lock value, so the data set is released
                ' as soon as that value is stored.
                EA_DS.Dispose()
                EAccess = Nothing
            End If
        End If
        'Handle Redirecting to LDAP or Standard Supplier Page
        If Session("ContactViaLDAP") = "Enabled" Then
            'Remove any LDAP Search Criteria
            Session.Remove("LDAPContactSearchCriteria")
            'Search Based on Selected ContactID
            If Not IsNothing(PublisherContact.SelectedItem) Then
                ' Only the trailing asterisk acts as a wildcard, giving a prefix match on the
                ' account name. Any asterisk typed in the item is escaped first, so "smith*"
                ' becomes "(& (sAMAccountName=smith\2a*) )".
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(PublisherContact.SelectedItem.Text) & "*) )")
            End If
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("LDAPContact.aspx")
        Else
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("Contact.aspx")
        End If
Handler:
    End Sub

    ''' <summary>
    ''' Opens the contact chosen in ResellerContact, following the same steps as the publisher
    ''' contact button.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Commit Rule to Redirect to Selected Contact
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************ 
        'Check User Permissions First.
        Dim permitted As Boolean = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") ' Update Permissions Flag  
        If permitted = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Save or Discard Record Prompt
        SaveDirtyData()
        'LINK TO CONTACT DETAILS FROM Reseller FIELD ************************************
        If Not IsNothing(ResellerContact.SelectedItem) Then
            ' Same rule as the publisher contact: a blank value skips the lookup.
            If Trim(ResellerContact.SelectedItem.Value) <> "" Then
                Dim EAccess As Object, EA_DS As DataSet
                Dim EA_Row As DataRow
                'Remove Highlighted Record
                Session.Remove("HighlightedContactDatagridID")
                'Remove Page Index
                Session.Remove("ContactPageIndex")
                'Build Datagrid Type - Retrieve Data - Build Datagrid
                'Remove Datagrid Type
                Session.Remove("ContactDatagridType")
                'Add Datagrid Type
                Session.Add("ContactDatagridType", "Contact")
                'Build WHERE Clause
                'Remove any existing contact search criteria
                Session.Remove("ContactSearchCriteria")
                'Get Value of Contact ID Only
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ResellerContact.SelectedItem.Text, "'", "''") & "'")
                'Create Contact Redirect Flag                            
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                'Modifications for Version 3.0.0.0
                'Get Data from Contact_ID Field of Contact Table
                EAccess = CreateObject("BizClass.NET")

                '************************************************************
                'Event Mapping
                'DLL Name    :EasyAccess
                'Class Name  :EasyAccessNet
                'Method Name :EAGet
                'New DLL Name    :EACache
                'New Class Name  :EACrudNet
                '************************************************************   
                EA_DS = EAccess.EAGet("Contact", "Contact_ID", "ContactID = '" & _
                    Replace(ResellerContact.SelectedItem.Text, "'", "''") & "'", 9999, _
                    "Contact_ID Asc", Session("LoginType"), Session("LoginID"),
                     Session.SessionID)
                If EA_DS.Tables(0).Rows.Count > 0 Then
                    EA_Row = EA_DS.Tables(0).Rows(0)
                    'Create Record Lock 
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", EA_Row.Item("Contact_ID").ToString)
                End If
                EA_DS.Dispose()
                EAccess = Nothing
            End If
        End If
        'Handle Redirecting to LDAP or Standard Supplier Page
        If Session("ContactViaLDAP") = "Enabled" Then
            'Remove any LDAP Search Criteria
            Session.Remove("LDAPContactSearchCriteria")
            'Search Based on Selected ContactID
            If Not IsNothing(ResellerContact.SelectedItem) Then
                ' The same prefix search as the publisher contact, built from the escaped
                ' ResellerContact text.
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(ResellerContact.SelectedItem.Text) & "*) )")
            End If
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("LDAPContact.aspx")
        Else
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("Contact.aspx")
        End If
Handler:
    End Sub

    ''' <summary>
    ''' Opens the contact chosen in SupportContact, following the same steps as the publisher
    ''' contact button.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        'Commit Rule to Redirect to Selected Contact
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************ 
        'Check User Permissions First.
        Dim permitted As Boolean = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") ' Update Permissions Flag  
        If permitted = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'Save or Discard Record Prompt
        SaveDirtyData()
        'LINK TO CONTACT DETAILS FROM SUPPORT FIELD ************************************
        If Not IsNothing(SupportContact.SelectedItem) Then
            ' Same rule as the publisher contact: a blank value skips the lookup.
            If Trim(SupportContact.SelectedItem.Value) <> "" Then
                Dim EAccess As Object, EA_DS As DataSet
                Dim EA_Row As DataRow
                'Remove Highlighted Record
                Session.Remove("HighlightedContactDatagridID")
                'Remove Page Index
                Session.Remove("ContactPageIndex")
                'Build Datagrid Type - Retrieve Data - Build Datagrid
                'Remove Datagrid Type
                Session.Remove("ContactDatagridType")
                'Add Datagrid Type
                Session.Add("ContactDatagridType", "Contact")
                'Build WHERE Clause
                'Remove any existing contact search criteria
                Session.Remove("ContactSearchCriteria")
                'Get Value of Contact ID Only
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(SupportContact.SelectedItem.Text, "'", "''") & "'")
                'Create Contact Redirect Flag                            
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                'Modifications for Version 3.0.0.0
                'Get Data from Contact_ID Field of Contact Table
                EAccess = CreateObject("BizClass.NET")

                '************************************************************
                'Event Mapping
                'DLL Name    :EasyAccess
                'Class Name  :EasyAccessNet
                'Method Name :EAGet
                'New DLL Name    :EACache
                'New Class Name  :EACrudNet
                '************************************************************   
                EA_DS = EAccess.EAGet("Contact", "Contact_ID", "ContactID = '" & _
                    Replace(SupportContact.SelectedItem.Text, "'", "''") & "'", 9999, _
                    "Contact_ID Asc", Session("LoginType"), Session("LoginID"),
                     Session.SessionID)
                If EA_DS.Tables(0).Rows.Count > 0 Then
                    EA_Row = EA_DS.Tables(0).Rows(0)
                    'Create Record Lock 
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", EA_Row.Item("Contact_ID").ToString)
                End If
                EA_DS.Dispose()
                EAccess = Nothing
            End If
        End If
        'Handle Redirecting to LDAP or Standard Supplier Page
        If Session("ContactViaLDAP") = "Enabled" Then
            'Remove any LDAP Search Criteria
            Session.Remove("LDAPContactSearchCriteria")
            'Search Based on Selected ContactID
            If Not IsNothing(SupportContact.SelectedItem) Then
                ' The same prefix search as the publisher contact, built from the escaped
                ' SupportContact text.
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(SupportContact.SelectedItem.Text) & "*) )")
            End If
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("LDAPContact.aspx")
        Else
            'Commit Rule to Redirect to Contact Search
            Response.Redirect("Contact.aspx")
        End If
Handler:
    End Sub

    ''' <summary>
    ''' Refills PublisherContact with the contacts of the chosen publisher company. The previous
    ''' contact selection is kept as the first entry.
    ''' </summary>
    Private Sub Publisher_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Publisher.SelectedIndexChanged
        'When Publisher Dropdown Selected Index Changed for the Grouped Fieldname - Populate ContactID Dropdowns
        '************************************************************
        'Code Separator
        '************************************************************  
        If Session("Tracing") = "False" Then On Error GoTo Handler
        '************************************************************ 
        'End Code Separator
        '************************************************************
        Dim rsResults As New ADODB.Recordset
        ' Holds the previous selection, then tracks the last ContactID seen so the loop can drop
        ' repeats. If nothing was selected it stays Nothing, which VB compares as an empty string.
        Dim ContactID_Copy As String
        Dim EAccess As Object
        'When Publisher Dropdown Selected Index Changed for the Grouped Fieldname - Populate ContactID Dropdowns
        'Check If It Contains Any Items
        If Not IsNothing(Publisher.SelectedItem) Then
            'Copy the selected text since it will be cleared
            If Not IsNothing(PublisherContact.SelectedItem) Then
                If Trim(PublisherContact.SelectedItem.Text) <> "" Then
                    ContactID_Copy = PublisherContact.SelectedItem.Text
                End If
            End If
            ' Clearing the list drops the old selection, which is why its text was copied first.
            ' Re-adding it as the first item keeps it selected by default after the refill.
            PublisherContact.Items.Clear()
            'The value for the first gorup should be the copied value
            PublisherContact.Items.Add(ContactID_Copy)
            ' This item is a single space, so Trim gives "". The contact buttons treat that as no
            ' contact and skip the lookup.
            PublisherContact.Items.Add(" ")
            'Create the temp PublisherContact.DBConfiguration
            EAccess = CreateObject("EasyAccess.biz")

            '************************************************************
            'Event Mapping
            'DLL Name    :EasyAccess
            'Class Name  :EasyAccessNet
            'Method Name :EAGet
            'New DLL Name    :EACache
            'New Class Name  :EACrudNet
            '************************************************************   
            'Modifications for Version 3.0.0.0 for Security Rules
            rsResults = EAccess.EAGet("Contact", "ContactID", "CompanyName = '" & _
            Replace(Publisher.SelectedItem.Text, "'", "''") & "'",
                            9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'Check to See If There Are Any Records
            If Not rsResults.EOF Then
                ' Moving to the first row is only done when a row exists, because an empty
                ' recordset has no first row to move to.
                rsResults.MoveFirst()
            End If
            ' Rows where ContactID is null are skipped. A value is added only when it differs from
            ' the value held just before it. With the "ContactID Asc" order, adjacent duplicates
            ' collapse. For example, with the copied value "Ann" and rows Ann, Ann, Bob, only Bob
            ' is added. Every row is also compared with the copied value in the first item, so
            ' it is not listed twice.
            Do While Not rsResults.EOF
                'Trap for undeleted records.
                If Not IsDBNull(rsResults.Fields("ContactID").Value) Then
                    'If Value is Blank then skip because there would be two blanks.
                    If ContactID_Copy <> rsResults.Fields("ContactID").Value AndAlso PublisherContact.Items(0).Text <> rsResults.Fields("ContactID").Value Then
                        ' Items added from a string get the same Text and Value. This lets the
                        ' contact buttons test Value and query by Text.
                        PublisherContact.Items.Add(rsResults.Fields("ContactID").Value)
                    End If
                    'The ContactID selected MUST equal the ContactID_Copy
                    ContactID_Copy = rsResults.Fields("ContactID").Value
                End If
                'Get Next Record.
                rsResults.MoveNext()
            Loop
            ' The recordset is closed only after the loop has read every row.
            rsResults.Close()
            ' Releasing the reference once the list is built keeps the component from being held
            ' across the request.
            EAccess = Nothing
        End If
        'Call to Set Focus
        SetFocus(PublisherContact)
Handler:
    End Sub

    ''' <summary>
    ''' Escapes the characters that are special inside an LDAP search filter value as a backslash
    ''' plus two hex digits. Each character is handled once, so a backslash added here is never
    ''' escaped again. For example, "a*b(c)" becomes "a\2ab\28c\29". Nothing returns an empty
    ''' string, so callers always get a usable filter fragment.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c : sb.Append("\5c")
                Case "*"c : sb.Append("\2a")
                Case "("c : sb.Append("\28")
                Case ")"c : sb.Append("\29")
                Case ChrW(0) : sb.Append("\00")
                Case Else : sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function


End Class
