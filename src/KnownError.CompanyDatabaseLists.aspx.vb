' Handles postback events on the known-error entry page. When a company is chosen it refreshes the
' SLA and Product lists; when a database is chosen it refreshes the group and agent assignment
' lists. It also resets the form and runs a two-step delete confirmation. Each handler first sends
' the user to the login page if the session's LoggedIn entry is gone, and when Session("Tracing")
' is "False" any runtime error jumps to the PageError label at the end, so the handler just stops.
' Data comes from late-bound COM objects whose EAGet calls take a table, columns, a where clause,
' a row limit, a sort order and the caller's session identity. Dropdowns are rebuilt with the
' previously shown text as the first item, then a blank " " item, then the query results.
Partial Class KnownError
    Inherits System.Web.UI.Page

    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        Dim strProductSaved, sCompanySelect, strProduct As String
        ' When Tracing holds any other value, no handler is installed and a runtime error goes on
        ' to ASP.NET's normal error handling.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        'See if session timed out
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        sCompanySelect = CompanyDropDownList.SelectedItem.Value
        Dim objData As Object
        objData = CreateObject("EasyAccess.biz")

        ' Quotes are doubled so a company name such as Smith's Ltd stays inside the SQL literal
        ' instead of ending it.
        Dim m_rdoTable As ADODB.Recordset = objData.EAGet("Company", "*", "CompanyName = '" & Replace(sCompanySelect, "'", "''") & "'", 99999, "CompanyID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If m_rdoTable.EOF = False Then
            m_rdoTable.MoveFirst()
            ' This selects the SLA item whose Value matches the company's SLA name, when the list
            ' contains one.
            If Not IsDBNull(m_rdoTable.Fields("SLAName").Value) Then
                ' FindByValue returns Nothing when no item matches, and IndexOf then gives -1, so
                ' the guard below leaves the SLA selection unchanged.
                Dim iSLAIndex As Integer = SLA.Items.IndexOf(SLA.Items.FindByValue(CStr(m_rdoTable.Fields("SLAName").Value)))
                If iSLAIndex >= 0 Then SLA.SelectedIndex = iSLAIndex
            End If
        End If
        m_rdoTable.Close()
        objData = Nothing


        'Save for later use
        If Not IsNothing(Product.SelectedItem) Then strProductSaved = Product.SelectedItem.Text

        'Clear out Product, Version, Platform, and Database dropdowns
        Product.Items.Clear()
        Product.Items.Add(strProductSaved)
        Product.Items.Add(" ")

        strProduct = ""
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            objData = CreateObject("EasyAccess.biz")
            ' Keeps products whose module is Incident or unset, and whose company is the selected
            ' one, unset, or a group that the logged-in agent belongs to. Group by gives one row
            ' per product, sorted ascending.
            m_rdoTable = objData.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))))" & " Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If m_rdoTable.EOF = False Then m_rdoTable.MoveFirst()

            Do While m_rdoTable.EOF = False

                'Assign Product
                If Not IsDBNull(m_rdoTable.Fields("Product").Value) Then
                    ' strProduct holds the previous row's product, so consecutive repeats are not
                    ' added twice.
                    If strProduct <> m_rdoTable.Fields("Product").Value Then Product.Items.Add(m_rdoTable.Fields("Product").Value)
                    strProduct = m_rdoTable.Fields("Product").Value
                End If

                m_rdoTable.MoveNext()
            Loop
            m_rdoTable.Close()
            objData = Nothing
        End If
        ' Puts the cursor in Summary on the client after the postback.
        SetFocus(Summary)

' A successful run also falls through to this label, so reaching it is the normal exit as well as
' the error exit.
PageError:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        'See if session timed out
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        ClearKnownError()
PageError:
    End Sub

    Private Sub Database_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo PageError

        'See if session timed out
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        ' Object(4) gives indexes 0 to 4; the branches below fill 0 to 3 with product, version,
        ' platform and database.
        Dim DataArr() As Object = New Object(4) {}
        Dim objData As Object
        Dim m_rdoTable As New ADODB.Recordset
        ' Keeps the currently shown group text so it can be put back as the first item once the
        ' list is rebuilt.
        Dim strSave As String = AssignedToGroup.SelectedItem.Text

        'Auto assign (if Product and AssignToGroup is set) Group based on Admin->GroupAssignments form
        If Session("GroupAssignments") = "Enabled" Then
            ' The blank " " item counts as no choice and is sent as an empty string.
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                DataArr(0) = Product.SelectedItem.Value
            Else
                DataArr(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                DataArr(1) = Version.SelectedItem.Value
            Else
                DataArr(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                DataArr(2) = Platform.SelectedItem.Value
            Else
                DataArr(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                DataArr(3) = Database.SelectedItem.Value
            Else
                DataArr(3) = ""
            End If
            objData = CreateObject("EasyAccess.biz")
            m_rdoTable = objData.getAssignToGroup("KnownError", DataArr, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The rebuilt list is: the saved text, a blank, then each group returned by
            ' getAssignToGroup.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(strSave)
            AssignedToGroup.Items.Add(" ")
            While m_rdoTable.EOF = False

                AssignedToGroup.Items.Add(m_rdoTable.Fields("GroupName").Value)

                m_rdoTable.MoveNext()
            End While
            m_rdoTable.Close()
            objData = Nothing

            Dim dsData As New Data.DataSet
            Dim dr As Data.DataRow
            objData = CreateObject("BizClass.NET")
            ' This second lookup uses BizClass.NET, which returns a DataSet, and needs an exact
            ' match on all four trimmed selections.
            dsData = objData.EAGet("GroupAssignments", "GroupName", "EAModule = 'KnownError' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "' and AssignDatabase = '" & Trim(Replace(Database.SelectedItem.Text, "'", "''")) & "'", 200, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Only a single unambiguous match replaces the first item's text; zero or several rows
            ' leave it as it was.
            If dsData.Tables(0).Rows.Count = 1 Then
                dr = dsData.Tables(0).Rows(0)
                AssignedToGroup.Items(0).Text = dr("GroupName").ToString
            End If
            dsData.Dispose()
            objData = Nothing
            ' Three items means saved text, blank and exactly one returned group, so that group is
            ' chosen. For example, "Support", " ", "Network" selects "Network".
            If AssignedToGroup.Items.Count = 3 Then AssignedToGroup.SelectedIndex = 2

            If Not (IsNothing(AssignedToGroup.SelectedItem)) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    objData = CreateObject("EasyAccess.biz")
                    ' Lists the agents in the chosen group whose status is Available, joining
                    ' GroupMembers to Groups and to Agents.
                    m_rdoTable = objData.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not AssignedTo.SelectedItem.Text = " " Then
                        strSave = AssignedTo.SelectedItem.Text
                    Else
                        strSave = ""
                    End If
                    AssignedTo.Items.Clear()
                    AssignedTo.Items.Add(" ")
                    ' The current agent, if any, is kept at index 1 right after the blank.
                    If strSave <> "" Then AssignedTo.Items.Add(strSave)
                    ' With no available agents the handler returns here, which skips the agent
                    ' auto-select and SetFocus below.
                    If m_rdoTable.EOF Then
                        m_rdoTable.Close()
                        objData = Nothing
                        Exit Sub
                    End If
                    While m_rdoTable.EOF = False
                        ' Skips the agent already added as the saved item so it does not appear
                        ' twice.
                        If m_rdoTable.Fields("AgentID").Value <> strSave Then
                            AssignedTo.Items.Add(m_rdoTable.Fields("AgentID").Value)
                        End If
                        m_rdoTable.MoveNext()
                    End While
                    m_rdoTable.Close()
                    objData = Nothing
                End If
            End If
        End If
        ' This runs even when group assignment is off. Two items means a blank plus exactly one
        ' agent, and that agent is selected.
        If Session("AgentAssignments") = "Enabled" Then
            If AssignedTo.Items.Count = 2 Then AssignedTo.SelectedIndex = 1
        End If

        SetFocus(Category)

PageError:
    End Sub

    Private Sub DeleteIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        'See if Delete permission
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = Nothing Then
            ' The message is written as a client-side VBScript MsgBox. Application holds localized
            ' strings keyed by the session language followed by the English text.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to Delete a Known Error.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check for Yes No Discard button to delete incident
        If DeleteIncident.Text = Application.Item(Session("Language") & " Delete") Then
            DeleteIncident.Text = Application.Item(Session("Language") & " Are you sure?")
            DeleteIncident.Enabled = False
            YesButton.Enabled = True
            NoButton.Enabled = True
        Else
            DeleteIncident.Text = Application.Item(Session("Language") & " Delete")
            DeleteIncident.Enabled = True
            YesButton.Enabled = False
            NoButton.Enabled = False
        End If

PageError:
    End Sub
End Class
