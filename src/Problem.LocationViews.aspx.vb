' Code-behind handlers for the Problem page that work on a location chain of company, business
' unit, site and organization. A change of organization reloads the Department list from
' departments that match the current selections. Each View button checks Contact read permission
' and looks up the ID of the selected item. It stores that ID and search text in Session, saves
' the page's pending data and redirects to the matching page. Errors go through On Error to
' PROC_ERR, which shows them as a client-side VBScript MsgBox in the ErrorMessage label.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ADODB
Imports System.Web
Imports System.Web.Mail

Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Refills the Department dropdown with departments that match all four selections. A blank
    ''' company, business unit or site does not widen the search: it matches only rows whose ID is 0
    ''' or null. Example: company "Main", blank unit and site, organization "Ops" builds "
    ''' CompanyName = 'Main' and (BusinessUnitID = 0 or BusinessUnitID is Null)  and (SiteID = 0 or
    ''' SiteID is Null)  and OrganizationName = 'Ops'".
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        Dim cntRows As Integer
        Dim WhereClause As String
        Dim objBizObject As Object
        Dim recBizList As New ADODB.Recordset

        On Error GoTo PROC_ERR
        If Session("Tracing") = "False" Then
            'Do nothing
        End If
        '-------------------------------------------------------
        ' Check that the user is logged in
        '-------------------------------------------------------
        If Session.Item("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by raising ThreadAbortException, which jumps to
            ' PROC_ERR. No message is shown there, so nothing below runs for a timed-out session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        cntRows = 0

        'get dropdown values and reload form elements
        'Remove Null value from Company Dropdown.  Get Company and BusinessUnit objects
        'into WhereClause.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            WhereClause = " (CompanyID = 0 or CompanyID is Null) "
        Else
            ' Doubling single quotes keeps a name such as Dock's End from closing the SQL string
            ' literal early.
            WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        'Remove Null value from businessunitdropdown list.

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            'If the user selected a business unit, add it criteria to the search WhereClause
            WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"

        End If

        If Trim(SiteDropDown.SelectedItem.Text) = "" Then
            WhereClause = WhereClause & " and (SiteID = 0 or SiteID is Null) "
        Else
            'If the user selected a site, add it criteria to the search WhereClause
            WhereClause = WhereClause & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        ' Unlike the three levels above, a blank organization adds no condition, so departments of
        ' every organization at that location match.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            WhereClause = WhereClause & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If
        ' Index 0 is always a placeholder with text " " and value 0. Rows added below therefore
        ' start at index 1, which keeps cntRows equal to the index of the newest item.
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        cntRows = 0


        objBizObject = CreateObject("EasyAccess.biz")
        ' The call gets the table, the column list, the filter, a row cap of 9999 and the sort
        ' order, along with the session's login type, login ID and session ID. Its result is read
        ' as an ADODB recordset.
        recBizList = objBizObject.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Override the prototype to return an ADODB recordset


        If Not recBizList.EOF Then
            recBizList.MoveFirst()
            Do Until recBizList.EOF
                ' Rows with a null DepartmentName are skipped and do not advance cntRows, so
                ' Items(cntRows) always refers to the item just added. Example: rows A, null, B
                ' give items " ", A, B at indexes 0, 1, 2.
                If Not (IsDBNull(recBizList.Fields("DepartmentName").Value)) Then
                    cntRows = cntRows + 1
                    Department.Items.Add(recBizList.Fields("DepartmentName").Value)
                    Department.Items(cntRows).Text = recBizList.Fields("DepartmentName").Value
                    Department.Items(cntRows).Value = recBizList.Fields("DepartmentID").Value
                End If
                recBizList.MoveNext()
            Loop
        End If

        recBizList.Close()

        objBizObject = Nothing

        ' Moves focus to Department, the next list the user fills in.
        SetFocus(Department)

        Exit Sub
' Any error jumps here and the handler shows its message. The Department list may then hold
' only the placeholder or a partial set.
PROC_ERR:
        ' Quotes in the error text are doubled and CR/LF become spaces so the text fits inside a
        ' one-line VBScript string. ThreadAbortException is passed over because a redirect raises
        ' it.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


    ''' <summary>
    ''' Opens BusinessUnit.aspx on the selected business unit, but only when the user has read
    ''' permission on Contact. When a unit is chosen, its ID goes into RecordLockBusinessUnitID.
    ''' When only the placeholder is chosen, the stored criteria and ID are cleared so the next page
    ''' does not reuse old values.
    ''' </summary>
    Private Sub ViewBusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click
        Dim CurrentBusinessUnitID As Long
        Dim objBizObject As Object
        Dim recBizList As New ADODB.Recordset
        Dim WhereClause As String

        On Error GoTo PROC_ERR
        If Session("Tracing") = "False" Then
            'do nothing
        Else
            ' Any Tracing value other than the exact string "False" writes a begin-procedure audit
            ' entry.
            WriteAuditEvent("Problem.aspx.vb.ViewBusinessUnit_Click", "N/A", "Begin procedure", "N/A", 3, Session("LoginID"), Session("LoginDB"), Err.Description, Session.SessionID)
        End If

        'If the user doesn't have at least read permission on Contact, then
        'show an error message.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message text is read from Application state. Its key is the session language
            ' followed by the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        recBizList = New Recordset
        'set current business unit
        'Added check for company so query does not retrieve incorrect records.  02/19/2007

        If BusinessUnit.SelectedItem.Text <> " " Then

            ' Company is added first. Each later condition checks Len(WhereClause) = 0 to decide
            ' whether it needs a leading " and ". Example: blank company and unit "East" give "
            ' BusinessUnitName = 'East'".
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            objBizObject = CreateObject("EasyAccess.biz")

            recBizList = objBizObject.EAGet("BusinessUnit", _
                                            "BusinessUnitID", _
                                            WhereClause, _
                                            9999, _
                                            "BusinessUnitName Asc", _
                                            Session("LoginType"), _
                                            Session("LoginID"), _
                                            Session.SessionID)
            'Override the prototype to return an ADODB recordset


            If Not recBizList.EOF Then
                recBizList.MoveFirst()
                ' Only the first row in BusinessUnitName order is used. If no row matches,
                ' RecordLockBusinessUnitID keeps whatever value it held before.
                CurrentBusinessUnitID = recBizList.Fields("BusinessUnitID").Value
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", CurrentBusinessUnitID)
            End If
            recBizList.Close()

            objBizObject = Nothing
        Else
            ' No unit chosen: both keys are dropped, so the target page gets no search text and no
            ' locked ID.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Remove("RecordLockBusinessUnitID")
        End If

        ' Replaced with False before every redirect, whether or not a unit was found.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)

        ' Must run before the redirect, because Response.Redirect ends the request and no code
        ' after it executes.
        SaveDirtyData()

        ' The ThreadAbortException raised here lands in PROC_ERR and is passed over without a
        ' message.
        Response.Redirect("BusinessUnit.aspx")


        Exit Sub
PROC_ERR:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same flow as ViewBusinessUnit_Click, for sites. The blank test uses Trim, so an all-space
    ''' site counts as none. The site name is also stored as a LIKE search text in
    ''' SiteSearchCriteria.
    ''' </summary>
    Private Sub ViewSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSite.Click
        Dim CurrentSiteID As Long
        Dim objBizObject As Object
        Dim recBizList As New ADODB.Recordset
        Dim WhereClause As String
        Dim LabelText As String
        On Error GoTo PROC_ERR
        If Session("Tracing") = "False" Then
            'do nothing
        Else
            WriteAuditEvent("Problem.aspx.vb.ViewSite_Click", "N/A", "Begin procedure", "N/A", 3, Session("LoginID"), Session("LoginDB"), Err.Description, Session.SessionID)
        End If

        'If the user doesn't have at least read permission on Contact, then
        'show an error message.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        recBizList = New Recordset

        'Added check for company so that query won't ignore company section and retrieve incorrect records.  02/19/2007

        'If the user selected a company, get its criteria from the search form


        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            'If the user selected a business unit, add it criteria to the search WhereClause
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' Always true here, because the outer If tests the same value. The site therefore
            ' always becomes the last condition in the filter.
            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            'set current site
            Session.Remove("SiteSearchCriteria")
            ' Example: site "North Yard" stores "SiteName Like '%North Yard%'". This is a
            ' substring match, while WhereClause uses exact equality to find the ID.
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "%'")
            LabelText = SiteDropDown.SelectedItem.Text

            objBizObject = CreateObject("EasyAccess.biz")
            recBizList = objBizObject.EAGet("Site", _
                                            "SiteID", _
                                            WhereClause, _
                                            9999, _
                                            "SiteName Asc", _
                                            Session("LoginType"), _
                                            Session("LoginID"), _
                                            Session.SessionID)
            'Override the prototype to return an ADODB recordset


            If Not recBizList.EOF Then
                recBizList.MoveFirst()
                ' Only the first SiteID in SiteName order is kept. With no match, the previous
                ' RecordLockSiteID stays in Session.
                CurrentSiteID = recBizList.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", CurrentSiteID)
            End If
            recBizList.Close()

            objBizObject = Nothing
        Else
            ' Blank site: clears the search text and the locked ID before opening Site.aspx.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If

        ' Reset on every path, before SaveDirtyData and the redirect.
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

        SaveDirtyData()

        Response.Redirect("Site.aspx")


        Exit Sub
PROC_ERR:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same flow for organizations, with a filter built from all four levels. There is no Else
    ''' branch here, so with the placeholder selected, any earlier OrganizationSearchCriteria and
    ''' RecordLockOrganizationID stay in Session.
    ''' </summary>
    Private Sub ViewOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click
        Dim CurrentOrganizationID As Long
        Dim objBizObject As Object
        Dim recBizList As New ADODB.Recordset
        Dim WhereClause As String
        Dim LabelText As String
        On Error GoTo PROC_ERR
        If Session("Tracing") = "False" Then
            'do nothing
        Else
            WriteAuditEvent("Problem.aspx.vb.ViewOrganization_Click", "N/A", "Begin procedure", "N/A", 3, Session("LoginID"), Session("LoginDB"), Err.Description, Session.SessionID)
        End If

        'If the user doesn't have at least read permission on Contact, then
        'show an error message.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        recBizList = New Recordset
        'If the user selected a company, get its criteria from the search form
        'Added trim function to company name on search

        'Added check to see if company was non-existent so it doesn't pick up incorrect records.  02/19/2007
        If Organization.SelectedItem.Text <> " " Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                WhereClause = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
            'If the user selected a business unit, add it criteria to the search WhereClause
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    WhereClause = WhereClause & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            'Add organization name search criteria
            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(WhereClause) = 0 Then
                    WhereClause = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    ' SQL keywords are case-insensitive, so " And " acts the same as " and "
                    ' elsewhere.
                    WhereClause = WhereClause & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("OrganizationSearchCriteria")
            ' Example: "Ops" stores "OrganizationName Like '%Ops%'", which also matches names such
            ' as "DevOps Team".
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")
            LabelText = Organization.SelectedItem.Text

            objBizObject = CreateObject("EasyAccess.biz")
            recBizList = objBizObject.EAGet("Organization", _
                                            "OrganizationID", _
                                            WhereClause, _
                                            9999, _
                                            "OrganizationName Asc", _
                                            Session("LoginType"), _
                                            Session("LoginID"), _
                                            Session.SessionID)
            'Override the prototype to return an ADODB recordset


            If Not recBizList.EOF Then
                recBizList.MoveFirst()
                ' Only the first OrganizationID in name order is kept. With no match, the previous
                ' value stays.
                CurrentOrganizationID = recBizList.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", CurrentOrganizationID)
            End If
            recBizList.Close()

            objBizObject = Nothing
        End If

        ' Set to False on every path, including the placeholder path that skips the lookup.
        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)

        ' Runs before the redirect so pending edits on this page are saved before the request
        ' ends.
        SaveDirtyData()

        Response.Redirect("Organization.aspx")


        Exit Sub
PROC_ERR:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
