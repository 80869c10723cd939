Imports ADODB

Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub ViewDepartment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewDepartment.Click
        ' While tracing is "False", any runtime error jumps to GeneralError. The
        ' ThreadAbortException that Response.Redirect raises also lands there and is filtered out
        ' below.
        If Session("Tracing") = "False" Then On Error GoTo GeneralError

        Dim ItemID As Long
        Dim SearchText As String
        Dim bizObject As Object
        Dim departments As Recordset
        Dim Where As String

        ' Quotes in the login ID are doubled before the permission check, as with every value
        ' placed in criteria here.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The Application lookup key is the language value joined to the English sentence, so
            ' the message shown is whatever is stored under that combined key.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & _
                """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        departments = New Recordset()
        Where = ""
        ' A single space is the placeholder text, so the lookup is skipped but the redirect still
        ' happens.
        If Department.SelectedItem.Text <> " " Then
            ' Filters are ANDed in the order company, business unit, site, organization,
            ' department, and blank dropdowns add nothing. For example, company A and department D
            ' give " CompanyName = 'A' and DepartmentName = 'D'".
            If Trim$(Company.SelectedItem.Text) <> "" Then
                Where = " CompanyName = '" + Replace(Company.SelectedItem.Text, "'", "''") + "'"
            End If
            If Trim$(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(Where) = 0 Then
                    Where = " BusinessUnitName = '" + Replace(BusinessUnit.SelectedItem.Text, "'", "''") + "'"
                Else
                    Where = Where + " and BusinessUnitName = '" + Replace(BusinessUnit.SelectedItem.Text, "'", "''") + "'"
                End If
            End If
            If Trim$(AssetSite.SelectedItem.Text) <> "" Then
                If Len(Where) = 0 Then
                    Where = "SiteName  = '" + Replace(AssetSite.SelectedItem.Text, "'", "''") + "'"
                Else
                    Where = Where + " and SiteName = '" + Replace(AssetSite.SelectedItem.Text, "'", "''") + "'"
                End If
            End If
            If Trim$(Organization.SelectedItem.Text) <> "" Then
                If Len(Where) = 0 Then
                    Where = "OrganizationName = '" + Replace(Organization.SelectedItem.Text, "'", "''") + "'"
                Else
                    Where = Where + " And OrganizationName = '" + Replace(Organization.SelectedItem.Text, "'", "''") + "'"
                End If
            End If
            If Trim$(Department.SelectedItem.Text) <> "" Then
                If Len(Where) = 0 Then
                    Where = " DepartmentName = '" + Replace(Department.SelectedItem.Text, "'", "''") + "'"
                Else
                    Where = Where + " and DepartmentName = '" + Replace(Department.SelectedItem.Text, "'", "''") + "'"
                End If
            End If

            ' The Department page filters by a substring of the department name only, while the ID
            ' lookup uses the exact combined filter.
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

            SearchText = Department.SelectedItem.Text
            bizObject = CreateObject("EasyAccess.biz")
            departments = bizObject.EAGet("Department", "DepartmentID", Where, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), _
            Session.SessionID)
            ' Rows are ordered by name and the first one supplies the ID. With no match,
            ' RecordLockDepartmentID keeps its earlier value.
            If departments.EOF = False Then
                departments.MoveFirst()
                ItemID = departments.Fields("DepartmentID").Value

                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", ItemID)

            End If
            ' The recordset is closed on both the match and no-match paths. An error before this
            ' point leaves it open.
            departments.Close()

            bizObject = Nothing
        End If

        Session.Remove("DepartmentInitialLoad")
        ' This is set on every click, even when no department is chosen.
        Session.Add("DepartmentInitialLoad", False)
        ' Pending edits are saved first because Redirect ends the request.
        SaveDirtyData()
        Response.Redirect("Department.aspx")
        Exit Sub

GeneralError:
        ' Double quotes become single quotes, and CR, LF and "<" become spaces, so the error text
        ' stays inside the one-line VBScript string and its script element.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " "), "<", " ") & _
            """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
