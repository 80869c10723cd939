' Rebuilds the page's dependent drop-down lists whenever the Company selection changes. A blank
' company refills BusinessUnit, ScheduleSite, Organization and Department with records that have
' no company (and no parent at any higher level). A named company with a non-empty value refills
' BusinessUnit and ScheduleSite with that company's records and resets Organization and Department
' to a single blank entry. Tier1 is then refilled with products and AssignedTo with contact IDs,
' each keeping the prior selection's text as its first item. Every query creates an EasyAccess.biz
' object, calls EAGet with the session's login type, login ID and session ID, walks the returned
' ADODB recordset, then closes it.
Imports ADODB

Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on postback when Company's selection changes. The two company branches test opposite
    ''' conditions on the trimmed text, so at most one of them rebuilds the four location lists. The
    ''' Tier1 and AssignedTo sections run for any selected company.
    ''' </summary>
    Private Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim TierText As String
        Dim AssignedText As String

        ' Only when Tracing is the string "False" does a runtime error jump to TraceError. That
        ' ends the handler quietly, leaving whichever lists were already rebuilt in place.
        If Session("Tracing") = "False" Then
            On Error GoTo TraceError
        End If

        ' Redirect ends the response, so nothing below runs for a timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim EasyAccess As Object
        Dim RecList As New ADODB.Recordset
        ' Tracks the index of the last item added. It starts at 0 because index 0 holds the blank
        ' placeholder.
        Dim RecCount As Object = 0
        ' Holds the previous value written, so consecutive repeats from a recordset are not added
        ' twice.
        Dim LastTextT As String = ""

        If IsNothing(Company.SelectedItem) = False Then
            ' Trim turns a single-space placeholder into "", so choosing the blank company takes
            ' this branch.
            If Trim(Company.SelectedItem.Text) = "" Then
                BusinessUnit.Items.Clear()
                ' A blank item with value 0 takes index 0, so the first real row lands at index 1
                ' and matches RecCount after its increment.
                BusinessUnit.Items.Add(" ")
                BusinessUnit.Items.Item(0).Text = " "
                BusinessUnit.Items.Item(0).Value = 0
                RecCount = 0
                EasyAccess = CreateObject("EasyAccess.biz")

                ' Arguments are table, column list, filter, row cap, sort order, then the caller's
                ' session identity. Here the filter selects business units not tied to any
                ' company.
                RecList = EasyAccess.EAGet("BusinessUnit",
                                           "BusinessUnitID, BusinessUnitName",
                                           "CompanyID = 0 or CompanyID Is Null",
                                           9999,
                                           "BusinessUnitName Asc",
                                           Session("LoginType"),
                                           Session("LoginID"),
                                           Session.SessionID)

                If RecList.EOF = False Then
                    RecList.MoveFirst()
                    Do While RecList.EOF = False
                        ' Rows with a null name are skipped without incrementing RecCount, keeping
                        ' the index aligned. For example, rows A, null, B put A at index 1 and B
                        ' at index 2.
                        If IsDBNull(RecList.Fields("BusinessUnitName").Value) = False Then
                            RecCount = RecCount + 1
                            BusinessUnit.Items.Add(RecList.Fields("BusinessUnitName").Value)
                            BusinessUnit.Items(RecCount).Text = RecList.Fields("BusinessUnitName").Value
                            BusinessUnit.Items(RecCount).Value = RecList.Fields("BusinessUnitID").Value
                        End If
                        RecList.MoveNext()
                    Loop
                End If
                ' The recordset is closed and the COM reference dropped before the next list
                ' creates its own object.
                RecList.Close()
                EasyAccess = Nothing


                ScheduleSite.Items.Clear()
                ScheduleSite.Items.Add(" ")
                ScheduleSite.Items.Item(0).Text = " "
                ScheduleSite.Items.Item(0).Value = 0
                RecCount = 0
                EasyAccess = CreateObject("EasyAccess.biz")

                ' Only sites with neither a business unit nor a company are listed.
                RecList = EasyAccess.EAGet("Site",
                                           "SiteID, SiteName",
                                           "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)",
                                           9999,
                                           "SiteName Asc",
                                           Session("LoginType"),
                                           Session("LoginID"),
                                           Session.SessionID)

                If RecList.EOF = False Then
                    RecList.MoveFirst()
                    Do While RecList.EOF = False
                        If IsDBNull(RecList.Fields("SiteName").Value) = False Then
                            RecCount = RecCount + 1
                            ScheduleSite.Items.Add(RecList.Fields("SiteName").Value)
                            ScheduleSite.Items(RecCount).Text = RecList.Fields("SiteName").Value
                            ScheduleSite.Items(RecCount).Value = RecList.Fields("SiteID").Value
                        End If
                        RecList.MoveNext()
                    Loop
                End If
                RecList.Close()
                EasyAccess = Nothing

                If ScheduleSite.Items.Count < 1 Then
                    ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
                End If


                Organization.Items.Clear()
                Organization.Items.Add(" ")
                Organization.Items.Item(0).Text = " "
                Organization.Items.Item(0).Value = 0
                RecCount = 0
                EasyAccess = CreateObject("EasyAccess.biz")

                ' Only organizations unlinked at the site, business unit and company levels are
                ' listed.
                RecList = EasyAccess.EAGet("Organization",
                                           "OrganizationID, OrganizationName",
                                           "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)",
                                           9999,
                                           "OrganizationName Asc",
                                           Session("LoginType"),
                                           Session("LoginID"),
                                           Session.SessionID)


                If RecList.EOF = False Then
                    RecList.MoveFirst()
                    Do While RecList.EOF = False
                        If IsDBNull(RecList.Fields("OrganizationName").Value) = False Then
                            RecCount = RecCount + 1
                            Organization.Items.Add(RecList.Fields("OrganizationName").Value)
                            Organization.Items(RecCount).Text = RecList.Fields("OrganizationName").Value
                            Organization.Items(RecCount).Value = RecList.Fields("OrganizationID").Value
                        End If
                        RecList.MoveNext()
                    Loop
                End If
                RecList.Close()
                EasyAccess = Nothing

                If Organization.Items.Count < 1 Then
                    Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
                End If

                Department.Items.Clear()
                Department.Items.Add(" ")
                Department.Items.Item(0).Text = " "
                Department.Items.Item(0).Value = 0
                RecCount = 0
                EasyAccess = CreateObject("EasyAccess.biz")

                ' Only departments with no company, business unit, site or organization are
                ' listed.
                RecList = EasyAccess.EAGet("Department",
                                           "DepartmentID, DepartmentName",
                                           "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)",
                                           9999,
                                           "DepartmentName Asc",
                                           Session("LoginType"),
                                           Session("LoginID"),
                                           Session.SessionID)

                If RecList.EOF = False Then
                    RecList.MoveFirst()
                    Do While RecList.EOF = False
                        If IsDBNull(RecList.Fields("DepartmentName").Value) = False Then
                            RecCount = RecCount + 1
                            Department.Items.Add(RecList.Fields("DepartmentName").Value)
                            Department.Items(RecCount).Text = RecList.Fields("DepartmentName").Value
                            Department.Items(RecCount).Value = RecList.Fields("DepartmentID").Value
                        End If
                        RecList.MoveNext()
                    Loop
                End If
                RecList.Close()
                EasyAccess = Nothing

                If Department.Items.Count < 1 Then
                    Department.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
                End If

            End If
        End If


        If IsNothing(Company.SelectedItem) = False Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                ' A company whose text is non-blank but whose value is empty leaves the four
                ' location lists as they were.
                If Company.SelectedItem.Value <> "" Then

                    BusinessUnit.Items.Clear()
                    BusinessUnit.Items.Add(" ")
                    BusinessUnit.Items.Item(0).Text = " "
                    BusinessUnit.Items.Item(0).Value = 0
                    RecCount = 0
                    EasyAccess = CreateObject("EasyAccess.biz")

                    ' Matches on company name text, not an ID. Replace doubles apostrophes so the
                    ' name stays inside the SQL literal, e.g. O'Neil becomes 'O''Neil'.
                    RecList = EasyAccess.EAGet("BusinessUnit",
                                                "BusinessUnitID, BusinessUnitName",
                                                "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'",
                                                9999,
                                                "BusinessUnitName Asc",
                                                Session("LoginType"),
                                                Session("LoginID"),
                                                Session.SessionID)


                    If RecList.EOF = False Then
                        RecList.MoveFirst()
                        Do While RecList.EOF = False
                            If IsDBNull(RecList.Fields("BusinessUnitName").Value) = False Then
                                RecCount = RecCount + 1
                                BusinessUnit.Items.Add(RecList.Fields("BusinessUnitName").Value)
                                BusinessUnit.Items(RecCount).Text = RecList.Fields("BusinessUnitName").Value
                                BusinessUnit.Items(RecCount).Value = RecList.Fields("BusinessUnitID").Value
                            End If
                            RecList.MoveNext()
                        Loop
                    End If
                    RecList.Close()
                    EasyAccess = Nothing


                    ScheduleSite.Items.Clear()
                    ' Unlike the other lists, this placeholder has empty text and an empty value
                    ' rather than " " and 0.
                    ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
                    If IsNothing(Company.SelectedItem) = False Then
                        If Trim(Company.SelectedItem.Text) <> "" Then
                            EasyAccess = CreateObject("EasyAccess.biz")
                            ' Lists the company's sites that sit outside any business unit, sorted
                            ' by name, with a cap of 99999 rows.
                            RecList = EasyAccess.EAGet("Site",
                                                        "SiteID, SiteName",
                                                        "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)",
                                                        99999,
                                                        "SiteName",
                                                        Session("LoginType"),
                                                        Session("LoginID"),
                                                        Session.SessionID)

                            ' No MoveFirst here; the loop starts at the current position of the
                            ' freshly returned recordset.
                            If RecList.EOF = False Then
                                Do While RecList.EOF = False
                                    ' A row needs both name and ID to be non-null. The ListItem
                                    ' constructor sets both at once, so no index counter is
                                    ' needed.
                                    If IsDBNull(RecList.Fields("SiteName").Value) = False And IsDBNull(RecList.Fields("SiteID").Value) = False Then
                                        ScheduleSite.Items.Add(New System.Web.UI.WebControls.ListItem(RecList.Fields("SiteName").Value, RecList.Fields("SiteID").Value))
                                    End If
                                    RecList.MoveNext()
                                Loop
                            End If
                            RecList.Close()
                            EasyAccess = Nothing

                        End If

                    End If

                    ' Organization and Department are only reset, not filled, when a company is
                    ' chosen.
                    Organization.Items.Clear()
                    Organization.Items.Add(" ")
                    Organization.Items.Item(0).Text = " "
                    Organization.Items.Item(0).Value = 0


                    Department.Items.Clear()
                    Department.Items.Add(" ")
                    Department.Items.Item(0).Text = " "
                    Department.Items.Item(0).Value = 0

                End If
            End If
        End If


        ' Keeps the current Tier1 text so it can be re-added as the first item after Clear,
        ' followed by a blank entry.
        If IsNothing(Tier1.SelectedItem) = False Then
            TierText = Tier1.SelectedItem.Text
        End If
        Tier1.Items.Clear()
        Tier1.Items.Add(TierText)
        Tier1.Items.Add(" ")

        LastTextT = ""

        ' Runs for a blank company as well. In that case the Company = '' part of the filter
        ' matches.
        If IsNothing(Company.SelectedItem) = False Then
            EasyAccess = CreateObject("EasyAccess.biz")

            ' Products for the Asset module or no module, whose Company is the selected one, is
            ' empty, or is the name of a group the logged-in agent belongs to. Group by Product
            ' returns one row per product.
            RecList = EasyAccess.EAGet("Categorizations",
                                       "Product",
                                       "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product",
                                       9999,
                                       "Product Asc",
                                       Session("LoginType"),
                                       Session("LoginID"),
                                       Session.SessionID)


            ' MoveFirst is called only when there is a row to move to; an empty recordset goes
            ' straight past the loop.
            If RecList.EOF = False Then RecList.MoveFirst()

            Do While RecList.EOF = False
                If IsDBNull(RecList.Fields("Product").Value) = False Then
                    ' Skips a product equal to the previous non-null one; rows A, A, B yield items
                    ' A, B. LastTextT only changes on non-null rows.
                    If LastTextT <> RecList.Fields("Product").Value Then
                        Tier1.Items.Add(RecList.Fields("Product").Value)
                    End If
                    LastTextT = RecList.Fields("Product").Value
                End If
                RecList.MoveNext()
            Loop
            RecList.Close()
            EasyAccess = Nothing
        End If

        '---Assigned To

        If IsNothing(Company.SelectedItem) = False Then
            ' The previous assignee is kept only when its text is non-blank.
            If IsNothing(AssignedTo.SelectedItem) = False Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    AssignedText = AssignedTo.SelectedItem.Text
                End If
            End If
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(AssignedText)
            AssignedTo.Items.Add(" ")

            EasyAccess = CreateObject("EasyAccess.biz")

            ' Fetches contact IDs for contacts whose CompanyName equals the selected text, in
            ' ascending order, so equal IDs arrive next to each other.
            RecList = EasyAccess.EAGet("Contact",
                                       "ContactID",
                                       "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'",
                                       9999,
                                       "ContactID Asc",
                                       Session("LoginType"),
                                       Session("LoginID"),
                                       Session.SessionID)


            LastTextT = ""
            If RecList.EOF = False Then RecList.MoveFirst()
            Do While RecList.EOF = False
                If IsDBNull(RecList.Fields("ContactID").Value) = False Then
                    ' Same adjacent-duplicate check as for products, applied to contact IDs.
                    If LastTextT <> RecList.Fields("ContactID").Value Then
                        AssignedTo.Items.Add(RecList.Fields("ContactID").Value)
                    End If
                    LastTextT = RecList.Fields("ContactID").Value
                End If
                RecList.MoveNext()
            Loop
            RecList.Close()
            EasyAccess = Nothing
        End If

' Jump target for the error handler. Normal flow also falls through here, and nothing follows it.
TraceError:
    End Sub

End Class
