' Handles the cascading selection lists and the navigation buttons of a software page. Choosing a
' value in Tier2 refills Tier3 with platforms for the product in Tier1, and choosing a value in
' Tier3 refills Tier4 with DB names. Each list gets a blank placeholder item, and choosing that
' placeholder sends the handler down its alternate branch. All reads go through a late-bound COM
' object made with CreateObject("EasyAccess.biz"). The two View buttons check read permission on
' "Contact", set or clear search and record-lock values in Session, call SaveDirtyData and
' redirect to Company.aspx or BusinessUnit.aspx, while every handler traps errors only while
' Session("Tracing") is "False".
Partial Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Tier3 from Categorizations rows that match the Tier1 product and, when a real version
    ''' is chosen, the Tier2 version; Tier4 ends up empty or holding only a placeholder.
    ''' </summary>
    Private Sub Tier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        ' When Tracing holds anything other than "False", no handler is installed and an error
        ' propagates out of the event instead of reaching HandleErr.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn entry sends the user to the login page with SessionTimeout=True in
        ' the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rs As New ADODB.Recordset
        Dim objSoftware As Object

        ' Placeholder items hold " " or "", which Trim reduces to length 0, so choosing one takes
        ' the Else branch; for example Value " " gives a trimmed length of 0. And does not
        ' short-circuit, so both sides are evaluated.
        If Not (IsNothing(Tier2.SelectedItem.Text)) And Trim(Tier2.SelectedItem.Value).Length <> 0 Then
            Dim item_criteria As Object
            'UPGRADE_WARNING: Couldn't resolve default property of object item_criteria. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            item_criteria = Tier2.SelectedItem.Text

            ' Tier3 and Tier4 depend on the Tier2 choice, so their old items are dropped and each
            ' starts again with a single-space placeholder.
            Tier3.Items.Clear()
            Tier4.Items.Clear()

            Tier3.Items.Add(" ")
            Tier4.Items.Add(" ")

            'UPGRADE_WARNING: Couldn't resolve default property of object objSoftware. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objSoftware = CreateObject("EasyAccess.biz")
            ' With a company chosen, rows for that company, for no company, or for any group the
            ' login belongs to (through GroupMembers and Groups) are kept; without one, the
            ' named-company test is dropped.
            If Not IsNothing(Me.Company.SelectedItem) Then
                ' Every value spliced into the filter has each single quote doubled so it stays
                ' inside its SQL literal, e.g. A'B becomes A''B. SQL evaluates AND before OR, so
                ' the part after "or (" matches product, version and group company without the
                ' EAModule test.
                rs = objSoftware.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Tier2.SelectedItem.Text, "'", "''") + "' And (Company = '" + Trim(Replace(Me.Company.SelectedItem.Text, "'", "''")) + "' or Company is NULL or Company = '') or (Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Tier2.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(CStr(Session("LoginID")), "'", "''") + "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = objSoftware.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Tier2.SelectedItem.Text, "'", "''") + "' And (Company is NULL or Company = '') or (Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Version = '" + Replace(Tier2.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(CStr(Session("LoginID")), "'", "''") + "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' Each Platform value becomes both the text and the value of a Tier3 item, in the
            ' order returned for the "Platform Asc" argument.
            If Not rs.EOF Then
                While Not rs.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Platform").Value, rs.Fields("Platform").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objSoftware = Nothing
        Else
            ' Choosing the Tier2 placeholder resets Tier2 to one empty item and lists platforms
            ' for the product alone, with no Version condition.
            Tier2.Items.Clear()
            Tier2.Items.Add("")

            'UPGRADE_WARNING: Couldn't resolve default property of object objSoftware. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objSoftware = CreateObject("EasyAccess.biz")
            If Not IsNothing(Me.Company.SelectedItem) Then
                ' Same company and group rules as the branch above, minus the Version condition.
                rs = objSoftware.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And (Company = '" + Trim(Replace(Me.Company.SelectedItem.Text, "'", "''")) + "' or Company is NULL or Company = '') or (Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(CStr(Session("LoginID")), "'", "''") + "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = objSoftware.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And (Company is NULL or Company = '') or (Product = '" + Replace(Tier1.SelectedItem.Text, "'", "''") + "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" + Replace(CStr(Session("LoginID")), "'", "''") + "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' This branch does not clear Tier3, so these items are appended after whatever Tier3
            ' already holds.
            If Not rs.EOF Then
                While Not rs.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Platform").Value, rs.Fields("Platform").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objSoftware = Nothing
            ' Tier4 is left with no items at all, not even a placeholder.
            Tier4.Items.Clear()
        End If

        Exit Sub
' HandleErr receives the error number, the description and a "Software:method" tag. Resume Next
' then continues with the statement after the one that failed, so the handler carries on after an
' error.
ErrorHandler:
        Call HandleErr(Err.Number, Err.Description, "Software:Tier2_SelectedIndexChanged")
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills Tier4 with the distinct DB values for the platform chosen in Tier3, or, when the
    ''' placeholder is chosen, rebuilds Tier3 from the Tier2 version.
    ''' </summary>
    Private Sub Tier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rs As New ADODB.Recordset
        Dim objSoftware As Object

        ' Same blank test as in the Tier2 handler: the " " placeholder trims to length 0 and goes
        ' to Else.
        If Not (IsNothing(Tier3.SelectedItem.Text)) And Trim(Tier3.SelectedItem.Value).Length <> 0 Then
            Dim tmp As Object
            'UPGRADE_WARNING: Couldn't resolve default property of object tmp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            tmp = Tier3.SelectedItem.Text
            ' Tier4 depends only on the Tier3 choice here, so it is reset to a single-space
            ' placeholder before the DB names are added.
            Tier4.Items.Clear()
            Tier4.Items.Add(" ")

            'UPGRADE_WARNING: Couldn't resolve default property of object objSoftware. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objSoftware = CreateObject("EasyAccess.biz")
            'UPGRADE_WARNING: Couldn't resolve default property of object tmp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            rs = objSoftware.EASelect("Select Distinct DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(tmp), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EASelect receives a whole SELECT statement. DISTINCT and ORDER BY DB list each name
            ' once and sorted, and the Tier3 text is trimmed and has its quotes doubled before it
            ' is spliced in.
            If Not rs.EOF Then
                While Not rs.EOF
                    Tier4.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("DB").Value, rs.Fields("DB").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objSoftware = Nothing
        Else
            ' Choosing the placeholder rebuilds Tier3 from every platform recorded for the Tier2
            ' version, whatever the product.
            Tier3.Items.Clear()
            Tier3.Items.Add("")

            'UPGRADE_WARNING: Couldn't resolve default property of object objSoftware. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objSoftware = CreateObject("EasyAccess.biz")
            ' Tier2.SelectedItem is read here, so Tier2 must still have a selection when this
            ' branch runs.
            rs = objSoftware.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    Tier3.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Platform").Value, rs.Fields("Platform").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objSoftware = Nothing
            ' As in the Tier2 handler, Tier4 ends empty, without a placeholder.
            Tier4.Items.Clear()
        End If

        Exit Sub
ErrorHandler:
        Call HandleErr(Err.Number, Err.Description, "Software:Tier3_SelectedIndexChanged")
        Resume Next
    End Sub

    ''' <summary>
    ''' Prepares Session for Company.aspx from the selected Company entry, then navigates there.
    ''' </summary>
    Private Sub ViewCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewCompany.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim RecordLockCompanyID As Long
        Dim strSearchValue As String
        'UPGRADE_NOTE: Object objContact may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim objContact As Object
        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rs As ADODB.Recordset

        'Check permissions
        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
            ' Without read permission on "Contact", a client-side VBScript MsgBox is written into
            ' ErrorMessage. Its text comes from Application, keyed by the session language
            ' followed by the English sentence, and the handler exits before any Session value
            ' changes.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' Trim makes both the " " placeholder and an empty item count as no company.
            If Trim(Me.Company.SelectedItem.Text) <> "" Then
                Session.Remove("CompanySearchCriteria")
                ' The stored criterion is a partial LIKE match, e.g. the text Blue gives
                ' CompanyName Like '%Blue%', while the lookup below uses exact equality.
                Session.Add("CompanySearchCriteria", "CompanyName Like '%" + Replace(Me.Company.SelectedItem.Text, "'", "''") + "%'")
                rs = New ADODB.Recordset
                strSearchValue = Me.Company.SelectedItem.Text

                'UPGRADE_WARNING: Couldn't resolve default property of object objContact. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objContact = CreateObject("EasyAccess.biz")
                rs = objContact.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(strSearchValue, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Only the first matching CompanyID becomes the record-lock id, and
                ' CompanyRedirect is set to "True" only when a match exists; with no match, any
                ' earlier RecordLockCompanyID stays in Session.
                If Not rs.EOF Then
                    rs.MoveFirst()
                    RecordLockCompanyID = rs.Fields("CompanyID").Value
                    Session.Remove("RecordLockCompanyID")
                    'UPGRADE_WARNING: Couldn't resolve default property of object RecordLockCompanyID. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Session.Add("RecordLockCompanyID", RecordLockCompanyID)
                    Session.Remove("CompanyRedirect")
                    Session.Add("CompanyRedirect", "True")
                End If
                rs.Close()
                objContact = Nothing
            Else
                Session.Remove("CompanySearchCriteria")
                ' "1=1" is true for every row, so the criterion matches every company.
                Session.Add("CompanySearchCriteria", "1=1")
            End If
        End If

        ' The datagrid type is set to "Company", and the highlighted row, page index and
        ' initial-load flag are reset before the company page loads.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        'Save modifications
        Call SaveDirtyData()

        ' SaveDirtyData runs first because Response.Redirect ends the request, so code after it
        ' does not run in the normal case.
        Response.Redirect("Company.aspx")

        Exit Sub
ErrorHandler:
        Call HandleErr(Err.Number, Err.Description, "Software:ViewCompany_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Prepares Session for BusinessUnit.aspx from the selected BusinessUnit entry, then navigates
    ''' there.
    ''' </summary>
    Private Sub ViewBusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim RecordLockBusinessUnitID As Long
        Dim strSearchValue As String
        'UPGRADE_NOTE: Object objContact may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim objContact As Object
        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rs As ADODB.Recordset

        'Check permissions
        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        rs = New ADODB.Recordset
        ' Unlike the company check, this compares against exactly one space, so only the " "
        ' placeholder counts as no selection; an item with text "" still runs the lookup with an
        ' empty name.
        If CStr(Me.BusinessUnit.SelectedItem.Text) <> " " Then
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" + Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") + "%'")
            strSearchValue = Me.BusinessUnit.SelectedItem.Text

            'UPGRADE_WARNING: Couldn't resolve default property of object objContact. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objContact = CreateObject("EasyAccess.biz")
            rs = objContact.EAGet("BusinessUnit", "BusinessUnitID", "BusinessUnitName = '" & Replace(strSearchValue, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The first exact-name match supplies RecordLockBusinessUnitID; with no match, any
            ' earlier value stays in Session.
            If Not rs.EOF Then
                rs.MoveFirst()
                RecordLockBusinessUnitID = rs.Fields("BusinessUnitID").Value
                Session.Remove("RecordLockBusinessUnitID")
                'UPGRADE_WARNING: Couldn't resolve default property of object RecordLockBusinessUnitID. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Session.Add("RecordLockBusinessUnitID", RecordLockBusinessUnitID)
            End If
            rs.Close()
            objContact = Nothing
        Else
            ' With no unit chosen, both the criterion and the lock id are removed, instead of the
            ' match-all "1=1" used for companies.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Remove("RecordLockBusinessUnitID")
        End If

        ' Only the initial-load flag is reset here; no datagrid type, highlight or paging keys are
        ' touched.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)

        'Save modifications
        Call SaveDirtyData()

        Response.Redirect("BusinessUnit.aspx")

        Exit Sub
' Same error routine as the other handlers, tagged with this handler's name.
ErrorHandler:
        Call HandleErr(Err.Number, Err.Description, "Software:ViewBusinessUnit_Click")
        Resume Next
    End Sub
End Class
