Imports System.Web.UI.WebControls

Partial Public Class PreDefinedServiceRequestSearch
    Inherits System.Web.UI.Page

    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click


        ' With Tracing set to "False", any runtime error jumps to ErrorHandler at the end and the
        ' click ends quietly; otherwise errors propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim IncidentCriteria As String

        Dim Op1 As String

        ' Single quotes in the login ID are doubled before the check, the same escaping every
        ' quoted literal below gets.
        If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Only a non-empty, non-numeric ID is rejected here; a blank ID simply adds no ID filter.
        If IncidentID.Text <> "" And Not IsNumeric(IncidentID.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The IncidentID must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Free-text criteria must pass both IsPlainCriteria and the business object's
        ' CheckCriteria for the Incident module. If either fails, the message is shown and the
        ' grid is rebound with the criteria already held in session, so the previous results stay
        ' on screen.
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            Dim Criteria = AdvancedSearchCriteria.Text

            Dim bizobject As Object
            bizobject = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(Criteria) OrElse bizobject.CheckCriteria("Incident", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                BindData()
                Exit Sub
            End If
        End If

        ' Both redirect flags are reset to "False" on every quick search, before any criteria are
        ' built.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        ' Every filter below is joined with this operator, so each one narrows the result further.
        Op1 = "And"

        ' A positive ID is negated: entering 42 yields "IncidentID = -42", while 0 or -42 is used
        ' exactly as typed. BindData only selects Incident rows with IncidentID < 1, so a positive
        ' ID would otherwise never match.
        If Trim(IncidentID.Text) <> "" AndAlso IsNumeric(IncidentID.Text) Then
            If CDbl(IncidentID.Text) > 0.0 Then
                IncidentCriteria = "IncidentID = -" & IncidentID.Text
            Else
                IncidentCriteria = "IncidentID = " & IncidentID.Text
            End If
        End If

        If Not IsNothing(Priority.SelectedItem) AndAlso Trim(Priority.SelectedItem.Value) <> "" Then
            ' The first filter added gets no leading operator; each later one is prefixed with "
            ' And ", e.g. "Priority = 2 And AssignedTo = 'x'".
            If IncidentCriteria = "" Or IncidentCriteria = "Not " Then
                IncidentCriteria = IncidentCriteria & " Priority = " & Priority.SelectedItem.Value
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " Priority = " & Priority.SelectedItem.Value
            End If
        End If
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso Trim(AssignedTo.SelectedItem.Value) <> "" Then
            If IncidentCriteria = "" Or IncidentCriteria = "Not " Then
                IncidentCriteria = IncidentCriteria & "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        ' Group and status filters use the selected Value with quotes doubled, so a group named
        ' Ops'A becomes 'Ops''A' in the SQL.
        If Trim(AssignToGroup.SelectedItem.Value) <> "" Then
            If IncidentCriteria = "" Or IncidentCriteria = "Not " Then
                IncidentCriteria = IncidentCriteria & "AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If IncidentCriteria = "" Or IncidentCriteria = "Not " Then
                IncidentCriteria = IncidentCriteria & "Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' The advanced text is wrapped in parentheses so an Or inside it stays grouped, giving "A
        ' And (B Or C)" rather than "A And B Or C".
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If


        ' A pre-saved criterion must pass IsPlainCriteria; on failure the grid is rebound with the
        ' old session criteria and nothing is saved. Otherwise it is appended in parentheses like
        ' the advanced text.
        If Not IsNothing(PreSavedCriteria) AndAlso Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
            If Not IsPlainCriteria(PreSavedCriteria.SelectedItem.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                BindData()
                Exit Sub
            End If
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " (" & PreSavedCriteria.SelectedItem.Text & ")"
            End If
        End If


        ' Product, Version, Platform and Database filters use the item's display Text rather than
        ' its Value; the database filter targets the column DB, which BindData renames for Change
        ' rows.
        If Not IsNothing(Product.SelectedItem) AndAlso Trim(Product.SelectedItem.Text) <> "" Then
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " " & "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) AndAlso Trim(Version.SelectedItem.Text) <> "" Then
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " " & "Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) AndAlso Trim(Platform.SelectedItem.Text) <> "" Then
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " " & "Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) AndAlso Trim(Database.SelectedItem.Text) <> "" Then
            If Len(IncidentCriteria) < 1 Then
                IncidentCriteria = "DB = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                IncidentCriteria = IncidentCriteria & " " & Op1 & " " & "DB = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        ' An attribute filter becomes a subquery on the Attribute table: with no value chosen it
        ' matches incidents that have that attribute at all, otherwise only those whose
        ' AttributeValue also matches.
        If Not IsNothing(AttributesList.SelectedItem) AndAlso Trim(AttributesList.SelectedItem.Text) <> "" Then

            If IncidentCriteria = "" Then
                If Trim(ValuesList.SelectedItem.Text) = "" Then
                    IncidentCriteria = " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                Else
                    IncidentCriteria = " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                End If

            Else
                If Trim(ValuesList.SelectedItem.Text) = "" Then
                    IncidentCriteria = IncidentCriteria & " " & Op1 & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                Else
                    IncidentCriteria = IncidentCriteria & " " & Op1 & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                End If
            End If
        End If
        ' When no filter was set, "1=1" keeps BindData's "and (criteria)" valid SQL and matches
        ' every row.
        If IncidentCriteria = "" Or IncidentCriteria = "Not " Then
            IncidentCriteria = "1=1"
        End If
        ' If SingleGroupMember holds anything other than False, results are restricted to that
        ' group; it is appended after the "1=1" default, so it applies even to an empty form.
        If Not IsNothing(Session("SingleGroupMember")) AndAlso CStr(Session("SingleGroupMember")) <> CStr(False) Then
            IncidentCriteria = IncidentCriteria & " And AssignedToGroup = '" & Replace(Session("SingleGroupMember"), "'", "''") & "'"
        End If
        ' BindData reads the criteria from this key; the saved page is reset to 0 so a new search
        ' starts on page one.
        Session.Remove("gbl_IncidentSearchCriteriaString")
        Session.Add("gbl_IncidentSearchCriteriaString", IncidentCriteria)
        Session.Remove("PreDefinedServiceRequestSearchDatagridPage")
        Session.Add("PreDefinedServiceRequestSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        ' GoneOut copies the form values to session before PopulateTable checks permission and
        ' binds the grid.
        GoneOut()
        PopulateTable()
' Errors trapped while Tracing is "False" land here and the method simply ends, leaving session
' state as far as it got.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Re-checks read permission, converts gbl_IncidentSortByOrder from "Ascending" or "Descending"
    ''' to "Asc" or "Desc", then binds the grid through BindData.
    ''' </summary>
    Public Sub PopulateTable()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Each conversion removes and re-adds the key; a value that is already "Asc" or "Desc" is
        ' left unchanged.
        If Session("gbl_IncidentSortByOrder") = "Ascending" Then
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Asc")
        End If
        If Session("gbl_IncidentSortByOrder") = "Descending" Then
            Session.Remove("gbl_IncidentSortByOrder")
            Session.Add("gbl_IncidentSortByOrder", "Desc")
        End If
        BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Resets the search form, empties and hides the results grid and removes the session keys that
    ''' QuickSearch and paging set, then reloads the attribute and product lists from the database.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        AdvancedSearchCriteria.Text = ""
        ' Blanking the Text and Value of the first item means QuickSearch_Click and GoneOut read
        ' an empty value from this list after a clear.
        Priority.SelectedIndex = 0
        Priority.SelectedItem.Text = ""
        Priority.SelectedItem.Value = ""

        Statusdropdownlist.SelectedIndex = 0
        Statusdropdownlist.SelectedItem.Text = ""
        Statusdropdownlist.SelectedItem.Value = ""

        IncidentID.Text = ""
        AssignedTo.SelectedIndex = 0
        AssignedTo.SelectedItem.Text = ""
        AssignedTo.SelectedItem.Value = ""

        AssignToGroup.SelectedIndex = 0
        AssignToGroup.SelectedItem.Text = ""
        AssignToGroup.SelectedItem.Value = ""

        ' Binding to Nothing empties the grid before it is hidden, and the page index returns to
        ' the first page.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("OpenIncidentRedirect")
        Session.Remove("Priority1Redirect")
        Session.Remove("PreDefinedServiceRequestSearchDatagridPage")
        ' With gbl_IncidentSearchCriteriaString removed, BindData gets no criteria until the next
        ' search.
        Session.Remove("gbl_IncidentSearchCriteriaString")

        Dim bizobject As Object
        Dim MyRecordset As ADODB.Recordset = New ADODB.Recordset

        ' The attribute list starts with a single-space entry, which QuickSearch trims to empty
        ' and so treats as no attribute filter.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")
        bizobject = CreateObject("EasyAccess.biz")

        ' UNION merges predefined attribute names with those already used on incidents and drops
        ' duplicates; the combined list is sorted by the first query's column name, AttributeName.
        MyRecordset = bizobject.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Incident' union select Distinct Attribute from Attribute WHERE EAModule = 'Incident'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The loop adds each name as both text and value; an empty recordset leaves only the blank
        ' entry.
        If Not (MyRecordset.EOF) Then

            MyRecordset.MoveFirst()

            Do While Not MyRecordset.EOF

                AttributesList.Items.Add(New ListItem(MyRecordset.Fields("AttributeName").Value, MyRecordset.Fields("AttributeName").Value))
                MyRecordset.MoveNext()
            Loop
        End If
        ' The recordset is closed and the reference dropped before a fresh object is created for
        ' the product query.
        MyRecordset.Close()
        bizobject = Nothing

        ValuesList.Items.Clear()
        ValuesList.Items.Add("")
        Product.Items.Clear()
        Product.Items.Add("")
        bizobject = CreateObject("EasyAccess.biz")
        ' Products come from Categorizations rows for the Change or Incident module or with no
        ' module at all; the filter string carries its own Group by Product clause.
        MyRecordset = bizobject.EAGet("Categorizations", "Product", "EAModule = 'Change' or EAModule='Incident' or EAModule = '' or EAModule is Null  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
        End If

        ' Each product name becomes an item whose text and value are the same, after the leading
        ' empty item.
        While Not MyRecordset.EOF
            Product.Items.Add(MyRecordset.Fields("Product").Value)
            MyRecordset.MoveNext()
        End While
        MyRecordset.Close()
        bizobject = Nothing


        ' Version, Platform and Database are reset to one blank entry each and are not refilled
        ' here.
        Version.Items.Clear()
        Version.Items.Add(" ")


        Platform.Items.Clear()
        Platform.Items.Add(" ")


        Database.Items.Clear()
        Database.Items.Add(" ")

' With Tracing "False", an error mid-way ends the clear here, so lists after the failing step keep
' their old items.
ErrorHandler:
    End Sub


End Class
