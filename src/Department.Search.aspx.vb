' Builds a filter condition from the department search form, saves it in session and rebinds the
' grid, and also handles the page's logout and navigation links. When Session("Tracing") is
' "False", each trapped handler turns on On Error GoTo, so any runtime error jumps to a label at
' the end and the handler returns quietly; otherwise errors propagate to the caller. StillLoggedIn
' looks up the session's login ID through the EasyAccess.biz COM object, first in Agents and then
' in LDAPLogin, and judges the result by the Status field. The navigation handlers call
' SaveDirtyData before redirecting, and the search handler passes its results to later requests
' only through session keys.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class Department
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each non-blank field adds one condition, and conditions are joined with " And " so a row
    ''' must satisfy all of them. Text boxes and most dropdowns match as prefixes (Like 'value%'),
    ''' State matches exactly, the four ID dropdowns compare numerically, and the date boxes compare
    ''' against a fixed time. For example, Name "Sales" and City "Ber" give DepartmentName Like
    ''' 'Sales%' And City Like 'Ber%'.
    ''' </summary>
    Private Sub SearchCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchCompany.Click
        

        ' Only when tracing is off is the error trap installed; with tracing on, an error surfaces
        ' instead of being swallowed at ErrorHandler.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim Comm As String = ""
        Dim And1 As String = " And "

        If Trim(Name.Text).Length <> 0 Then
            ' Replace doubles each single quote so a quote typed by the user stays inside the SQL
            ' string literal, turning O'Neil into O''Neil.
            Comm = "DepartmentName Like '" & Replace(Trim(Name.Text), "'", "''") & "%'"
        End If

        If Trim(Address.Text).Length <> 0 Then
            ' Comm is still empty only when no earlier field added a condition, so the first
            ' condition is written without the leading " And ".
            If Comm = "" Then
                Comm = "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(City.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Country.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Zip.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Comment.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Phone.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Fax.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Website.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Vendor.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            End If
        End If

        ' Dropdowns are tested on SelectedItem.Value, so an item whose value is blank adds no
        ' filter even if its text is not blank.
        If Trim(SLA.SelectedItem.Value).Length <> 0 Then
            If Comm = "" Then
                Comm = "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If
        If Trim(State.SelectedItem.Value).Length <> 0 Then
            If Comm = "" Then
                ' State uses equality rather than Like, so only the exact selected value matches.
                Comm = "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
            Else
                Comm = Comm & And1 & "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(Category.SelectedItem.Value).Length <> 0 Then
            If Comm = "" Then
                Comm = "Category Like '" & Replace(Trim(Category.SelectedItem.Value), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Category Like '" & Replace(Trim(Category.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If
        If Trim(Connectivity.SelectedItem.Value).Length <> 0 Then
            If Comm = "" Then
                Comm = "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Value), "'", "''") & "%'"
            Else
                Comm = Comm & And1 & "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If
        ' The test is on the item's text but the filter uses its value passed through Val, which
        ' yields 0 for a value with no leading number; the number is concatenated without quotes.
        If Trim(CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "CompanyID = " & Val(CompanyDropDown.SelectedItem.Value)
            Else
                Comm = Comm & And1 & "CompanyID = " & Val(CompanyDropDown.SelectedItem.Value)
            End If
        End If
        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "BusinessUnitID = " & Val(BusinessUnitDropDown.SelectedItem.Value)
            Else
                Comm = Comm & And1 & "BusinessUnitID = " & Val(BusinessUnitDropDown.SelectedItem.Value)
            End If
        End If
        If Trim(SiteDropDown.SelectedItem.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "SiteID = " & Val(SiteDropDown.SelectedItem.Value)
            Else
                Comm = Comm & And1 & "SiteID = " & Val(SiteDropDown.SelectedItem.Value)
            End If
        End If
        If Trim(OrganizationDropDown.SelectedItem.Text).Length <> 0 Then
            If Comm = "" Then
                Comm = "OrganizationID = " & Val(OrganizationDropDown.SelectedItem.Value)
            Else
                Comm = Comm & And1 & "OrganizationID = " & Val(OrganizationDropDown.SelectedItem.Value)
            End If
        End If

        ' Text that IsDate rejects is skipped without a message, so the search runs as if the box
        ' were empty. Year, Month and Day convert the text to a date and are written as
        ' year-month-day with no zero padding, and the comparison is equality against that day at
        ' 12:00:00.
        If Len(Trim(StartDate.Text)) > 0 Then
            If IsDate(Trim(StartDate.Text)) Then
                If Comm = "" Then
                    Comm = "StartDate = '" & Year(Trim(StartDate.Text)) & "-" & Month(Trim(StartDate.Text)) & "-" & Day(Trim(StartDate.Text)) & " 12:00:00'"
                Else
                    Comm = Comm & And1 & " StartDate = '" & Year(Trim(StartDate.Text)) & "-" & Month(Trim(StartDate.Text)) & "-" & Day(Trim(StartDate.Text)) & " 12:00:00'"
                End If
            End If
        End If
        If Len(Trim(EndDate.Text)) > 0 Then
            If IsDate(Trim(EndDate.Text)) Then
                If Comm = "" Then
                    Comm = "EndDate = '" & Year(Trim(EndDate.Text)) & "-" & Month(Trim(EndDate.Text)) & "-" & Day(Trim(EndDate.Text)) & " 12:00:00'"
                Else
                    Comm = Comm & And1 & " EndDate = '" & Year(Trim(EndDate.Text)) & "-" & Month(Trim(EndDate.Text)) & "-" & Day(Trim(EndDate.Text)) & " 12:00:00'"
                End If
            End If
        End If
        If Len(Trim(RenewalDate.Text)) > 0 Then
            If IsDate(Trim(RenewalDate.Text)) Then
                If Comm = "" Then
                    Comm = "RenewalDate = '" & Year(Trim(RenewalDate.Text)) & "-" & Month(Trim(RenewalDate.Text)) & "-" & Day(Trim(RenewalDate.Text)) & " 12:00:00'"
                Else
                    Comm = Comm & And1 & " RenewalDate = '" & Year(Trim(RenewalDate.Text)) & "-" & Month(Trim(RenewalDate.Text)) & "-" & Day(Trim(RenewalDate.Text)) & " 12:00:00'"
                End If
            End If
        End If
        If Len(Trim(ExpiryDate.Text)) > 0 Then
            If IsDate(Trim(ExpiryDate.Text)) Then
                If Comm = "" Then
                    Comm = "ExpiryDate = '" & Year(Trim(ExpiryDate.Text)) & "-" & Month(Trim(ExpiryDate.Text)) & "-" & Day(Trim(ExpiryDate.Text)) & " 12:00:00'"
                Else
                    Comm = Comm & And1 & " ExpiryDate = '" & Year(Trim(ExpiryDate.Text)) & "-" & Month(Trim(ExpiryDate.Text)) & "-" & Day(Trim(ExpiryDate.Text)) & " 12:00:00'"
                End If
            End If
        End If
        ' With no criteria the filter becomes 1=1, so the stored value is always a complete
        ' condition that is true for every row.
        If Comm = "" Then
            Comm = "1=1"
        End If
        ' The new criteria replace the old under DepartmentSearchCriteria, and the highlighted row
        ' and page index are cleared so no earlier selection or page position remains in session.
        Session.Remove("DepartmentSearchCriteria")
        Session.Add("DepartmentSearchCriteria", Comm)

        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Department")

        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")

        ' The grid type passed here is the value just stored in session.
        BindData(Session("DepartmentDatagridType"))

' Reached both by normal fall-through after BindData and by a trapped error; nothing here reports
' the error.
ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Abandon discards every session value, including the search criteria and login ID, before
        ' the redirect.
        Session.Abandon()

        'Send user to back the login screen.
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns True only when a matching row exists and its Status is not "Logged Out"; a missing
    ''' row gives False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim ID As String
        Dim objAccess As Object
        Dim RS As Recordset
        ' Quotes in the login ID are doubled because the ID is concatenated into the AgentID and
        ' LDAPLoginID conditions below.
        ID = Replace(Session("LoginID"), "'", "''")


        objAccess = CreateObject("EasyAccess.biz")
        RS = objAccess.EAGet("Agents", "Status", "AgentID ='" & ID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' EOF right after the query means no Agents row for this ID, so the check falls back to
        ' the LDAPLogin table with a fresh COM object.
        If RS.EOF = True Then
            StillLoggedIn = False
            RS.Close()
            objAccess = Nothing

            objAccess = CreateObject("EasyAccess.biz")
            RS = objAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & ID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF = True Then
                StillLoggedIn = False

            ElseIf Not IsDBNull(RS.Fields("Status").Value) AndAlso RS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False

            Else
                ' In this branch a null Status counts as logged in, unlike the Agents branch
                ' below, where a null Status counts as logged out.
                StillLoggedIn = True

            End If

        Else
            ' In the Agents branch, only the first returned row's Status is read.
            RS.MoveFirst()

            If IsDBNull(RS.Fields("Status").Value) Then
                StillLoggedIn = False

            ElseIf RS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False

            Else
                StillLoggedIn = True
            End If

        End If

        ' Closing here on the normal path means the State test at ErrorHandler finds the recordset
        ' closed and does not close it again.
        RS.Close()
        objAccess = Nothing

ErrorHandler:
        ' After a trapped error, an open recordset is closed here and the function returns its
        ' last assigned value, or False if none was assigned; RS can still be Nothing if the error
        ' came before the first query returned.
        If Not RS Is Nothing AndAlso RS.State <> ObjectStateEnum.adStateClosed Then RS.Close()
    End Function

    ''' <summary>
    ''' This handler installs no error trap, so errors from SaveDirtyData or the redirect propagate
    ''' whatever the Tracing setting.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        'Checks if the data has changed, if it has then it prompts the user
        SaveDirtyData()

        'Send user to the change profile screen.
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Checks if the data has changed, if it has then it prompts the user
        SaveDirtyData()

        'Send user to the change password screen.
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Checks if the data has changed, if it has then it prompts the user
        SaveDirtyData()

        ' The flag is stored as the string "True", and the Priority1Redirect and
        ' SearchDatagridPage keys are removed before the redirect to Search.aspx.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Remove("SearchDatagridPage")

        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

End Class
