Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

#Region "Click Events"

    ''' <summary>
    ''' Each filled search field adds one condition to a SQL filter fragment, joined by " And ".
    ''' Text fields become prefix matches such as Name Like 'x%', while company and SLA must match
    ''' exactly. The fragment is stored in the session, the grid's highlight and page index are
    ''' cleared, and BindData then reloads the results using that fragment.
    ''' </summary>
    Private Sub SearchBusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchBusinessUnit.Click

        ' The error trap is set only when the Tracing session value equals "False". If the key is
        ' absent, the comparison fails and errors are raised instead. When trapped, a failure
        ' jumps to the end of the method, so any later steps, including BindData, are skipped
        ' without any message.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler


        ' An empty SQLString means no condition has been added yet. Every block below tests for
        ' this to decide whether to put AndString in front. Example: Name "Ac" and City "Lon" give
        ' "BusinessUnitName Like 'Ac%' And City Like 'Lon%'". Single quotes in the input are
        ' doubled so they stay inside the SQL literal.
        Dim SQLString As String = ""
        Dim AndString As String = " And "


        'Name
        If Trim(Me.Name.Text).Length <> 0 Then SQLString = "BusinessUnitName Like '" & Replace(Trim(Me.Name.Text), "'", "''") & "%'"

        'Company
        If Trim(Me.CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                ' Whether the company filter applies is decided by the blankness of the item's
                ' Text, but the condition uses the item's Value as CompanyID. A blank entry adds
                ' no company condition.
                SQLString = "CompanyID = '" & Replace(Trim(CompanyDropDown.SelectedItem.Value), "'", "''") & "'"
            Else
                SQLString = SQLString & AndString & "CompanyID = '" & Replace(Trim(CompanyDropDown.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        'Address
        If Trim(Me.Address.Text).Length <> 0 Then
            If SQLString = "" Then
                ' The same pattern repeats for every field: trimmed input, doubled quotes and a
                ' trailing % wildcard, so the stored value only has to start with what was typed.
                SQLString = "StreetAddress Like '" & Replace(Trim(Me.Address.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "StreetAddress Like '" & Replace(Trim(Me.Address.Text), "'", "''") & "%'"
            End If
        End If
        'City
        If Trim(Me.City.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "City Like '" & Replace(Trim(Me.City.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "City Like '" & Replace(Trim(Me.City.Text), "'", "''") & "%'"
            End If
        End If
        'Country
        If Trim(Me.Country.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Country Like '" & Replace(Trim(Me.Country.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Country Like '" & Replace(Trim(Me.Country.Text), "'", "''") & "%'"
            End If
        End If
        'Zip
        If Trim(Me.Zip.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "PCode Like '" & Replace(Trim(Me.Zip.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "PCode Like '" & Replace(Trim(Me.Zip.Text), "'", "''") & "%'"
            End If
        End If
        'Comment
        If Trim(Me.Comment.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Comments Like '" & Replace(Trim(Me.Comment.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Comments Like '" & Replace(Trim(Me.Comment.Text), "'", "''") & "%'"
            End If
        End If
        'Phone
        If Trim(Me.Phone.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Phone Like '" & Replace(Trim(Me.Phone.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Phone Like '" & Replace(Trim(Me.Phone.Text), "'", "''") & "%'"
            End If
        End If
        'Fax
        If Trim(Me.Fax.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Fax Like '" & Replace(Trim(Me.Fax.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Fax Like '" & Replace(Trim(Me.Fax.Text), "'", "''") & "%'"
            End If
        End If
        'Website
        If Trim(Me.Website.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "WebSite Like '" & Replace(Trim(Me.Website.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "WebSite Like '" & Replace(Trim(Me.Website.Text), "'", "''") & "%'"
            End If
        End If
        'Vendor
        If Trim(Me.Vendor.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Vendor Like '" & Replace(Trim(Me.Vendor.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Vendor Like '" & Replace(Trim(Me.Vendor.Text), "'", "''") & "%'"
            End If
        End If
        'SLA
        If Trim(SLA.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                ' SLA is compared with = rather than Like, so only an exact SLA name matches.
                SQLString = "SLAName = '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "'"
            Else
                SQLString = SQLString & AndString & "SLAName = '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "'"
            End If
        End If
        'State
        If Trim(State.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                ' For the state, status, category and connectivity lists, the selected text is
                ' matched as a prefix with Like, not compared exactly.
                SQLString = "StateProv Like '" & Replace(Trim(State.SelectedItem.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "StateProv Like '" & Replace(Trim(State.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        'Status
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Status Like '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Status Like '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        'Category 
        If Trim(Category.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Category Like '" & Replace(Trim(Category.SelectedItem.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Category Like '" & Replace(Trim(Category.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        'Connectivity
        If Trim(Connectivity.SelectedItem.Text).Length <> 0 Then
            If SQLString = "" Then
                SQLString = "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Text), "'", "''") & "%'"
            Else
                SQLString = SQLString & AndString & "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If


        'Date Filters
        'for dates they have been instructed to type a date in the correct format since users just type nonsense into here.
        If Len(Trim(Me.StartDate.Text)) > 0 Then
            ' Text that IsDate rejects is ignored without any message, and no date condition is
            ' added for that field.
            If IsDate(Trim(Me.StartDate.Text)) Then
                If SQLString = "" Then
                    ' CDate parses the text using the current culture. The date is rebuilt as
                    ' year-month-day with no zero padding and " 12:00:00" appended, then compared
                    ' with =. Only rows stored with exactly that date and time match.
                    SQLString = "StartDate = '" & Year(CDate(Trim(Me.StartDate.Text))) & "-" & Month(CDate(Trim(Me.StartDate.Text))) & "-" & Day(CDate(Trim(Me.StartDate.Text))) & " 12:00:00'"
                Else
                    ' The extra leading space after AndString only doubles a space in the SQL and
                    ' does not change its meaning.
                    SQLString = SQLString & AndString & " StartDate = '" & Year(CDate(Trim(Me.StartDate.Text))) & "-" & Month(CDate(Trim(Me.StartDate.Text))) & "-" & Day(CDate(Trim(Me.StartDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        ' The end, renewal and expiry dates follow the same IsDate check and the same fixed
        ' 12:00:00 format as the start date.
        If Len(Trim(Me.EndDate.Text)) > 0 Then
            If IsDate(Trim(Me.EndDate.Text)) Then
                If SQLString = "" Then
                    SQLString = "EndDate = '" & Year(CDate(Trim(Me.EndDate.Text))) & "-" & Month(CDate(Trim(Me.EndDate.Text))) & "-" & Day(CDate(Trim(Me.EndDate.Text))) & " 12:00:00'"
                Else
                    SQLString = SQLString & AndString & " EndDate = '" & Year(CDate(Trim(Me.EndDate.Text))) & "-" & Month(CDate(Trim(Me.EndDate.Text))) & "-" & Day(CDate(Trim(Me.EndDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        If Len(Trim(Me.RenewalDate.Text)) > 0 Then
            If IsDate(Trim(Me.RenewalDate.Text)) Then
                If SQLString = "" Then
                    SQLString = "RenewalDate = '" & Year(CDate(Trim(Me.RenewalDate.Text))) & "-" & Month(CDate(Trim(Me.RenewalDate.Text))) & "-" & Day(CDate(Trim(Me.RenewalDate.Text))) & " 12:00:00'"
                Else
                    SQLString = SQLString & AndString & " RenewalDate = '" & Year(CDate(Trim(Me.RenewalDate.Text))) & "-" & Month(CDate(Trim(Me.RenewalDate.Text))) & "-" & Day(CDate(Trim(Me.RenewalDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        If Len(Trim(Me.ExpiryDate.Text)) > 0 Then
            If IsDate(Trim(Me.ExpiryDate.Text)) Then
                If SQLString = "" Then
                    SQLString = "ExpiryDate = '" & Year(CDate(Trim(Me.ExpiryDate.Text))) & "-" & Month(CDate(Trim(Me.ExpiryDate.Text))) & "-" & Day(CDate(Trim(Me.ExpiryDate.Text))) & " 12:00:00'"
                Else
                    SQLString = SQLString & AndString & " ExpiryDate = '" & Year(CDate(Trim(Me.ExpiryDate.Text))) & "-" & Month(CDate(Trim(Me.ExpiryDate.Text))) & "-" & Day(CDate(Trim(Me.ExpiryDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        ' When no field is filled, "1=1" is stored so the criteria is never empty and matches
        ' every row.
        If SQLString = "" Then
            SQLString = "1=1"
        End If

        ' Removing the key before adding it means only this search's criteria stays under the key.
        Session.Remove("BusinessUnitSearchCriteria")
        Session.Add("BusinessUnitSearchCriteria", SQLString)

        ' The grid type is stored first and then read back from the session as BindData's
        ' argument, so the two must agree.
        Session.Remove("BusinessUnitDatagridType")
        Session.Add("BusinessUnitDatagridType", "BusinessUnit")

        'Remove the current selected BusinessUnit from the data grid.
        Session.Remove("HighlightedBusinessUnitDatagridID")

        'Remove the current page from the Session so it won't mess up the Data Grid Results.
        Session.Remove("BusinessUnitPageIndex")

        'Display the data for the selected BusinessUnit
        BindData(Session("BusinessUnitDatagridType"))


' Both normal completion and a trapped error fall through to this label and simply end the method.
Err_Handler:
    End Sub

    ''' <summary>
    ''' If LastPage is not set, the click does nothing. This handler has no error trap, so a failed
    ''' redirect is raised.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        If Not IsNothing(Session.Item("LastPage")) Then
            Response.Redirect(Session.Item("LastPage"))
        End If
    End Sub

    ''' <summary>
    ''' The OpenIncidentRedirect flag is written before the redirect because Response.Redirect ends
    ''' the request. Contact and LDAP-Contact logins go to ContactSearch.aspx, and all other logins
    ''' go to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        ' With Or, both comparisons are always evaluated; either login type value sends the user
        ' to the contact page.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

Err_Handler:

    End Sub

    ''' <summary>
    ''' The StartNewIncident flag is set to "True" first. Contact logins then go to
    ''' ServiceRequest.aspx and all others go to Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If

Err_Handler:

    End Sub

    ''' <summary>
    ''' Dirty data is saved before the login type is checked, so edits are kept even when the
    ''' profile change is refused.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.

        If Session.Item("LoginType") = "Contact" Then
            ' The message text is an Application entry keyed by the session language followed by
            ' the English sentence. It is written into the ErrorMessage label as a client-side
            ' VBScript MsgBox whose title comes from MsgBoxTitle. Exit Sub then skips the
            ' redirect.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Only Agents can change their Profile.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ChangeProfile.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' Saving must come before the redirect, since nothing runs after Response.Redirect.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.
        Response.Redirect("ChangePassword.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' The destination is read from the ConsolePage session value, so the console the user returns
    ''' to depends on what was stored there earlier.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.
        Response.Redirect(Session.Item("ConsolePage"))

Err_Handler:

    End Sub

    ''' <summary>
    ''' This method has the same body as GoBackButton_Click but no Handles clause, so it runs only
    ''' if it is attached to an event elsewhere.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.
        Response.Redirect("Incident.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' Saves pending edits, then returns to Incident.aspx.
    ''' </summary>
    Private Sub GoBackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoBackButton.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.
        Response.Redirect("Incident.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' Sets the Priority1Redirect flag and uses the same contact versus other login split as
    ''' LinkButton2_Click.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

Err_Handler:

    End Sub

    ''' <summary>
    ''' Session.Abandon discards all session state, including the login and the stored search
    ''' criteria, before the user is sent to Login.aspx.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        Session.Abandon()

        Response.Redirect("Login.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' Pending edits are saved before leaving for Site.aspx, as in the other navigation handlers.
    ''' </summary>
    Private Sub Sites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sites.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        'Check for any dirty saves and save them also.
        SaveDirtyData()
        'Redirect to the next page.
        Response.Redirect("Site.aspx")

Err_Handler:

    End Sub

#End Region

End Class
