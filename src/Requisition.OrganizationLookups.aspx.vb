Partial Public Class Requisition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds an exact-match filter from the company, business unit, site and organization lists,
    ''' looks up the first matching organization and stores its ID as RecordLockOrganizationID, then
    ''' saves the form's unsaved values and redirects to Organization.aspx. The redirect and the
    ''' session changes at the end still happen when the organization item is the single-space
    ''' blank, so the user reaches the organization page either way.
    ''' </summary>
    Protected Sub OrganizationLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationLookup.Click

        Dim Criteria As String
        Dim objBizClass As Object
        Dim ResultsDataTable As DataTable
        Dim ResultsDataSet As DataSet
        Dim ResultsDataRow As DataRow
        Dim OrganizationID As Long
        Dim Value As String

        ' When Tracing is "False", errors jump to TrapError and appear as a message box; with any
        ' other value they propagate to the page.
        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        ' Reading organizations needs Read permission on the Contact module. On refusal a VBScript
        ' MsgBox script with the localized text is written into ErrorMessage, and the handler
        ' stops before any session value changes.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


            If Organization.SelectedItem.Text <> " " Then

                ' Each non-blank list adds one clause, with single quotes doubled. The first
                ' clause starts Criteria and later ones are joined with "and". Example: company
                ' Main, a blank unit, site North and organization O'Hara give " CompanyName =
                ' 'Main' and SiteName = 'North' And OrganizationName = 'O''Hara'".
                If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                    Criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If

                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    If Len(Criteria) = 0 Then
                        Criteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Criteria = Criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If

                If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                    If Len(Criteria) = 0 Then
                        Criteria = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Criteria = Criteria & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If

                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(Criteria) = 0 Then
                        Criteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Criteria = Criteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If

                Session.Remove("OrganizationSearchCriteria")
                ' The stored criterion is a contains-match on the organization name alone. For
                ' example, Sales becomes "OrganizationName Like '%Sales%'". The exact Criteria
                ' above is used only for the ID lookup.
                Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")
                Value = Organization.SelectedItem.Text

                objBizClass = CreateObject("BizClass.NET")
                ResultsDataSet = objBizClass.EAGet("Organization", "OrganizationID", Criteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Only the first row in name order is used. With no match, the earlier
                ' RecordLockOrganizationID is left as it was.
                If ResultsDataSet.Tables(0).Rows.Count > 0 Then
                    ResultsDataRow = ResultsDataSet.Tables(0).Rows(0)
                    ' Under Option Strict Off, the ID text is converted to Long on assignment.
                    OrganizationID = ResultsDataRow.Item("OrganizationID").ToString
                    Session.Remove("RecordLockOrganizationID")
                    Session.Add("RecordLockOrganizationID", OrganizationID)
                End If

                ResultsDataSet.Dispose()
                objBizClass = Nothing

            End If

            Session.Remove("OrganizationInitialLoad")
            Session.Add("OrganizationInitialLoad", False)

            ' Unsaved form values are saved before leaving. Page_Load restores them through
            ' RestoreDirtyData on its next first request.
            SaveDirtyData()

            Response.Redirect("Organization.aspx")

TrapError:
        ' Response.Redirect ends the request with a ThreadAbortException, and this check keeps
        ' that exception from being shown. Other errors have quotes doubled and line breaks turned
        ' to spaces, so the text fits in one VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"


    End Sub

    ''' <summary>
    ''' Works like the organization lookup, but for departments. The department name joins the
    ''' filter, the first matching ID goes to RecordLockDepartmentID, a contains-match on the
    ''' department name goes to DepartmentSearchCriteria, and the page redirects to Department.aspx.
    ''' Unlike the organization handler, the lookup runs only when the trimmed department text is
    ''' non-empty.
    ''' </summary>
    Protected Sub DepartmentLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DepartmentLookup.Click

        Dim Criteria As String
        Dim objBizClass As Object
        Dim ResultsDataTable As DataTable
        Dim ResultsDataSet As DataSet
        Dim ResultsDataRow As DataRow
        Dim OrganizationID As Long
        Dim DepartmentID As Long
        Dim Value As String

        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Department.SelectedItem.Text) <> "" Then

            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                Criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(Criteria) = 0 Then
                    Criteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    Criteria = Criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                If Len(Criteria) = 0 Then
                    Criteria = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    Criteria = Criteria & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(Criteria) = 0 Then
                    Criteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    Criteria = Criteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Department.SelectedItem.Text) <> "" Then
                If Len(Criteria) = 0 Then
                    Criteria = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    Criteria = Criteria & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")
            Value = Department.SelectedItem.Text

            objBizClass = CreateObject("BizClass.NET")
            ResultsDataSet = objBizClass.EAGet("Department", "DepartmentID", Criteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no match, the earlier RecordLockDepartmentID stays as it was.
            If ResultsDataSet.Tables(0).Rows.Count > 0 Then
                ResultsDataRow = ResultsDataSet.Tables(0).Rows(0)
                DepartmentID = ResultsDataRow.Item("DepartmentID").ToString
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", DepartmentID)
            End If

            ResultsDataSet.Dispose()
            objBizClass = Nothing

        End If

        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)

        SaveDirtyData()
        Response.Redirect("Department.aspx")

TrapError:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"


    End Sub

End Class
