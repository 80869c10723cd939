Imports System.Web.UI
Partial Public Class RequisitionSearch
    Inherits System.Web.UI.Page

    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        ' QuickSearch Button Click Event To Find Incidents.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim LogicOperator, strCriteria0 As String
        Dim theOtherDate, theSDate As Date
        Dim strCriteria1, strCriteria2 As String
        Dim strCriteria3 As String

        If (IncidentID.Text <> "" And Not (IsNumeric(IncidentID.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
              Application.Item(Session("Language") & " The Requisition ID must be a whole Number.") & _
              " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'ErrMsg Handling (1) (In response to incorrect date input by user)
        If (SDate.Text <> "" And Not IsDate(SDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
              Application.Item(Session("Language") & " The Start Date is an incorrect Date format. Please select using the Calendar.") & _
              " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'ErrMsg Handling (1a) (In response to incorrect date input by user)
        If (EDate.Text <> "" And Not IsDate(EDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
              Application.Item(Session("Language") & " The End Date is an incorrect Date format. Please select using the Calendar.") & _
              " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            'ErrMsg Handling (2) (In response to invalid criteria input by user)
            Dim strCpy As String
            strCpy = AdvancedSearchCriteria.Text + " and 1=2"
            Dim oBiz As Object = CreateObject("EasyAccess.biz")

            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse Not CBool(oBiz.CheckCriteria("Requisition", strCpy, Session("LoginType"), Session("LoginID"), Session.SessionID)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                  Application.Item(Session("Language") & " The Advanced Search Criteira is invalid. It must be valid SQL Where-Clause syntax.") & _
                  " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Not IsPlainCriteria(PreSavedCriteria.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
              Application.Item(Session("Language") & " The Advanced Search Criteira is invalid. It must be valid SQL Where-Clause syntax.") & _
              " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        If LogicalOperator.Items(0).Selected = True Then 'Assigns a T or F statement to the combined SQL statement
            LogicOperator = " And"
        Else
            LogicOperator = "Or"
        End If

        If NotOperator.Checked = True Then 'Assigns a T or F statement for that not operator
            strCriteria0 = "Not "
            LogicOperator = LogicOperator + " Not "
        Else
            strCriteria0 = ""
        End If

        'Adds to Requisitions criteria / compares the Requisition ID text box value with Requisition ID
        If Trim(IncidentID.Text) <> "" Then
            strCriteria0 = strCriteria0 + "RequisitionID = " + IncidentID.Text
        End If

        'Adds to strCriteria 1 / Priority Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If Trim(Priority.SelectedItem.Value) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + " Priority = " + Priority.SelectedItem.Value
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + _
                  " Priority = " + Priority.SelectedItem.Value
            End If
        End If

        'Adds to strCriteria 2 / Assigned To Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If Trim(AssignedTo.SelectedItem.Value) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "AssignedTo = '" + _
                    Replace(AssignedTo.SelectedItem.Value, "'", "''") + "'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + _
                  " AssignedTo = '" + Replace(AssignedTo.SelectedItem.Value, "'", "''") + "'"
            End If
        End If

        'Adds on to strCriteria 3 / Company Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If Trim(CompanyDropDown.SelectedItem.Value) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "CompanyName = '" + _
                      Replace(CompanyDropDown.SelectedItem.Value, "'", "''") + "'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + " CompanyName = '" + _
                  Replace(CompanyDropDown.SelectedItem.Value, "'", "''") + "'"
            End If
        End If

        'Adds on to strCriteria / Contact Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        Dim Firstname, ContactLastName As String
        If Trim(ContactName.SelectedItem.Value) <> "" Then
            Firstname = Replace(Left(ContactName.SelectedItem.Value, InStr(ContactName.SelectedItem.Value, " ") - 1), "'", "''")
            ContactLastName = Replace(Right(ContactName.SelectedItem.Value, Len(ContactName.SelectedItem.Value) - InStr(ContactName.SelectedItem.Value, " ")), "'", "''")
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "(FirstName = '" + _
                  Firstname + "' And LastName = '" + ContactLastName + "')"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + _
                  " (FirstName = '" + Firstname + "' And LastName = '" + ContactLastName + "')"
            End If
        End If

        'Adds on to strCriteria / Group Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If Trim(AssignToGroup.SelectedItem.Value) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "AssignedToGroup = '" + _
                  Replace(AssignToGroup.SelectedItem.Value, "'", "''") + "'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + _
                  " AssignedToGroup = '" + Replace(AssignToGroup.SelectedItem.Value, "'", "''") + "'"
            End If
        End If

        'Adds on to strCriteria / Status Dropdown
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        'This block of code checks if a status was selected from the dropdownlist.
        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "Status = '" + Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") + "'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + _
                  " Status = '" + Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") + "'"
            End If
        End If

        'Adds on to strCriteria / Last Name Text Box
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If Trim(LastName.Text) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "LastName Like '%" + _
                      Replace(LastName.Text, "'", "''") + "%'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + " LastName Like '%" + _
                      Replace(LastName.Text, "'", "''") + "%'"
            End If
        End If

        'Adds on to strCriteria / Date Between start date and end date
        'Checks to see if any of the previous functions have been called to add Criteria to strcriteria
        If SDate.Text <> "" Or EDate.Text <> "" Then
            If Not IsNothing(SDate) Then
                If Not IsDate(SDate.Text) And SDate.Text <> "" Then
                    'ErrMsg Handling (4) (In response to incorrect date input by user)
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                       Application.Item(Session("Language") & " The Start Date is not a proper Date format. Please select a date from the Calendar.") & _
                       " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            If Not IsNothing(EDate) Then
                If Not IsDate(EDate.Text) And EDate.Text <> "" Then
                    'ErrMsg Handling (5) (In response to incorrect date input by user)
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                      Application.Item(Session("Language") & " The End Date is not a proper Date format. Please select a date from the Calendar.") & _
                      " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            'Sets up EDate if not set by user
            If IsNothing(EDate) Then
                strCriteria2 = "2039-12-31 00:00:01"
            Else
                If EDate.Text = "" Then strCriteria2 = "2039-12-31 00:00:01" Else strCriteria2 = EDate.Text
            End If

            'Sets up SDate if not set by user
            If IsNothing(SDate) Then
                strCriteria1 = "1990-01-01 23:59:59:"
            Else
                If SDate.Text = "" Then strCriteria1 = "1990-01-01 23:59:59" Else strCriteria1 = SDate.Text
            End If

            theSDate = CType(strCriteria1, Date)
            strCriteria3 = Year(theSDate) & "-" & Month(theSDate) & "-" & Day(theSDate) & " 00:00:01"
            strCriteria1 = strCriteria3
            theOtherDate = strCriteria2
            strCriteria3 = Year(theOtherDate) & "-" & Month(theOtherDate) & "-" & Day(theOtherDate) & " 23:59:59"
            strCriteria2 = strCriteria3

            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "CreateDate >= '" + _
                  strCriteria1 + "' And" + _
                  " CreateDate <= '" + strCriteria2 + "'"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + " CreateDate >= '" + _
                  strCriteria1 + "' And CreateDate <= '" + strCriteria2 + "'"
            End If
        End If

        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If strCriteria0 = "" Or strCriteria0 = "Not " Then
                strCriteria0 = strCriteria0 + "(" + AdvancedSearchCriteria.Text + ")"
            Else
                strCriteria0 = strCriteria0 + " " + LogicOperator + " (" + _
                  AdvancedSearchCriteria.Text + ")"
            End If
        End If

        If Not IsNothing(PreSavedCriteria) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If strCriteria0 = "" Or strCriteria0 = "Not " Then
                    strCriteria0 = strCriteria0 + "(" + PreSavedCriteria.SelectedItem.Text + ")"
                Else
                    strCriteria0 = strCriteria0 + " " + LogicOperator + " (" + _
                      PreSavedCriteria.SelectedItem.Text + ")"
                End If
            End If
        End If

        If strCriteria0 = "" Or strCriteria0 = "Not " Then
            strCriteria0 = "1=1"
        End If

        If Not IsNothing(Session("SingleGroupMember")) AndAlso CStr(Session("SingleGroupMember")) <> CStr(False) Then
            strCriteria0 = strCriteria0 + " And AssignedToGroup = '" + Replace(Session("SingleGroupMember"), "'", "''") + "'"
        End If

        '1) Session Key "gbl_RequisitionSearchCriteriaString" is added to session.
        '2) the value for "gbl_RequisitionSearchCriteriaString" is the concatenated 'strCriteria0' string 
        'that must contain valid SQL Where-Clause syntax.
        Session.Remove("gbl_RequisitionSearchCriteriaString")
        Session.Add("gbl_RequisitionSearchCriteriaString", strCriteria0)
        Session.Remove("gbl_RequisitionSortByField")
        Session.Add("gbl_RequisitionSortByField", SortBy.SelectedItem.Text)
        Session.Remove("gbl_RequisitionSortByOrder")
        Session.Add("gbl_RequisitionSortByOrder", SortOrder.SelectedItem.Text)
        GoneOut()
        BindData()
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Public Sub PopulateTable()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Determines if a user has Read Permissions Permission.
        'If the user has permissions, then proceed to PopulateTable function.
        'If user doesn't have Read Permissions Permission, then display message box.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
              Application.Item(Session("Language") & " You do not have Requisition Read Permission.") & _
              " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("gbl_RequisitionSortByOrder") = "Ascending" Then
            Session.Remove("gbl_RequisitionSortByOrder")
            Session.Add("gbl_RequisitionSortByOrder", "Asc")
        End If

        If Session("gbl_RequisitionSortByOrder") = "Descending" Then
            Session.Remove("gbl_RequisitionSortByOrder")
            Session.Add("gbl_RequisitionSortByOrder", "Desc")
        End If
        BindData()
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        GoneOut()
        Response.Redirect("Requisition.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        GoneOut()
        Response.Redirect("Contact.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Company_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        GoneOut()
        Response.Redirect("Company.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        AdvancedSearchCriteria.Text = ""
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
        CompanyDropDown.SelectedIndex = 0
        CompanyDropDown.SelectedItem.Text = ""
        CompanyDropDown.SelectedItem.Value = ""
        ContactName.SelectedIndex = 0
        ContactName.SelectedItem.Text = ""
        ContactName.SelectedItem.Value = ""
        AssignToGroup.SelectedIndex = 0
        AssignToGroup.SelectedItem.Text = ""
        AssignToGroup.SelectedItem.Value = ""
        SDate.Text = ""
        EDate.Text = ""
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        NotOperator.Checked = False

        LastName.Text = "" '<-- clears the Lastname text box
        PreSavedCriteria.SelectedIndex = 0
        PreSavedCriteria.SelectedItem.Text = ""
        PreSavedCriteria.SelectedItem.Value = ""
        Session.Remove("OpenIncidentRedirect")
        Session.Remove("Priority1Redirect")
        Session.Remove("RequisitionSearchDatagridPage")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

End Class
