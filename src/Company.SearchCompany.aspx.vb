' Code-behind for the company page. The search handler turns the filled-in fields into one filter
' string, stores it in session with the grid type "Company", clears the saved highlight and page
' index, and then calls BindData. Most other handlers call SaveDirtyData and then
' Response.Redirect to another page. Some of them first set a session flag, such as
' OpenIncidentRedirect, StartNewIncident or the business unit search criteria. SaveDirtyData must
' come before the redirect, because a one-argument Response.Redirect ends the request and nothing
' after it runs.
Imports System.Security.Permissions
Imports Microsoft.VisualBasic

Partial Public Class Company
    Inherits System.Web.UI.Page

    Private Sub SearchCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchCompany.Click
        ' With Tracing set to "False", any runtime error jumps to error_, which shows the error
        ' text in ErrorMessage. Any other value, or no value, lets the error surface.
        If Session("Tracing") = "False" Then
            On Error GoTo error_
        End If

        ' Collects the filter as "Column Like 'value%'" clauses joined by AndString, so every text
        ' field does a prefix match on its column.
        Dim CompanySearchCriteria As String
        Dim AndString As String

        CompanySearchCriteria = ""

        AndString = " And "

        ' Example: a Name of " O'Brien " is trimmed and its quote doubled, which gives
        ' "CompanyName Like 'O''Brien%'". A blank or all-space field adds nothing.
        If Trim(Name.Text).length <> 0 Then
            CompanySearchCriteria = "CompanyName Like '" & Replace(Trim(Name.Text), "'", "''") & "%'"
        End If

        If Trim(Address.Text).Length <> 0 Then
            ' The empty-string test decides whether AndString goes in front. The first non-blank
            ' field starts the string, and each later one is appended. For example, Name "Acme"
            ' and City "Lon" give "CompanyName Like 'Acme%' And City Like 'Lon%'". The fields are
            ' checked in a fixed order, so this order sets the order of the clauses.
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "StreetAddress Like '" & Replace(Trim(Address.Text).ToString, "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(City.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Country.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Zip.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Comment.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If


        If Trim(Phone.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Fax.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Website.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Vendor.Text).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            End If
        End If

        ' Dropdowns are read through SelectedItem.Value, so an entry whose value is empty or only
        ' spaces adds no clause. If a list has no items, SelectedItem is Nothing and reading Value
        ' raises an error, which is handled as set up at the start of this method.
        If Trim(SLA.SelectedItem.Value).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        If Trim(State.SelectedItem.Value).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "StateProv Like '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "StateProv Like '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        If Trim(Status.SelectedItem.Value).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Status Like '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Status Like '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        If Trim(Category.SelectedItem.Value).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Category Like '" & Replace(Trim(Category.SelectedItem.Value), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Category Like '" & Replace(Trim(Category.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        If Trim(Connectivity.SelectedItem.Value).length <> 0 Then
            If CompanySearchCriteria = "" Then
                CompanySearchCriteria = "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Value), "'", "''") & "%'"
            Else
                CompanySearchCriteria = CompanySearchCriteria & AndString & "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        ' A date clause is added only when the text is non-blank and IsDate accepts it. Text that
        ' does not parse is skipped silently, and the search still runs with the other fields.
        ' CDate parses using the current culture.
        If Len(Trim(StartDate.Text)) > 0 Then
            If IsDate(Trim(StartDate.Text)) Then
                If CompanySearchCriteria = "" Then
                    ' Rebuilds the date as year-month-day with a fixed time of 12:00:00 and tests
                    ' it for exact equality. Month and day are not zero-padded, so a date on the
                    ' 7th of March becomes the year followed by "-3-7 12:00:00".
                    CompanySearchCriteria = "StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00'"
                Else
                    ' This branch adds an extra space before the column name, which yields "And
                    ' StartDate = ..." and does not change the meaning of the expression.
                    CompanySearchCriteria = CompanySearchCriteria & AndString & " StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        If Len(Trim(EndDate.Text)) > 0 Then
            If IsDate(Trim(EndDate.Text)) Then
                If CompanySearchCriteria = "" Then
                    CompanySearchCriteria = "EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00'"
                Else
                    CompanySearchCriteria = CompanySearchCriteria & AndString & " EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        If Len(Trim(RenewalDate.Text)) > 0 Then
            If IsDate(Trim(RenewalDate.Text)) Then
                If CompanySearchCriteria = "" Then
                    CompanySearchCriteria = "RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00'"
                Else
                    CompanySearchCriteria = CompanySearchCriteria & AndString & " RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        If Len(Trim(ExpiryDate.Text)) > 0 Then
            If IsDate(Trim(ExpiryDate.Text)) Then
                If CompanySearchCriteria = "" Then
                    CompanySearchCriteria = "ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00'"
                Else
                    CompanySearchCriteria = CompanySearchCriteria & AndString & " ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00'"
                End If
            End If
        End If

        ' With every field blank, "1=1" matches every row, so the stored criteria string is never
        ' empty.
        If CompanySearchCriteria = "" Then
            CompanySearchCriteria = "1=1"
        End If

        ' Removing the key and then adding it replaces any criteria left from an earlier search.
        Session.Remove("CompanySearchCriteria")
        Session.Add("CompanySearchCriteria", CompanySearchCriteria)

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")

        ' Drops the stored highlighted row and page index, so neither value from an earlier search
        ' stays in session when the new result is bound.
        Session.Remove("HighlightedCompanyDatagridID")

        Session.Remove("CompanyPageIndex")

        ' Passes the grid type just stored, "Company", to BindData, which builds the grid from the
        ' session values set above.
        BindData(Session("CompanyDatagridType"))

        Exit Sub
error_:
        ' HtmlEncode makes the error text display as plain text in the label rather than be read
        ' as markup.
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)

    End Sub

    ''' <summary>
    ''' Returns to the page stored in LastPage. If that key is absent, nothing happens and the page
    ''' just posts back. Unlike the handlers below, this one does not call SaveDirtyData.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click

        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ' The flag is stored before the redirect, because code after Response.Redirect would not
        ' run. Login types "Contact" and "LDAP-Contact" go to ContactSearch.aspx, and every other
        ' value, including none, goes to Search.aspx.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If


    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click


        ' Sets StartNewIncident and then chooses the target by login type. Contacts go to
        ' ServiceRequest.aspx and everyone else goes to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo error_
        End If
        ' Only the exact value "Contact" gets the message, so "LDAP-Contact" users are redirected
        ' to ChangeProfile.aspx. The message text is looked up in Application by the language code
        ' joined with the English sentence. It is written into ErrorMessage as a client-side
        ' VBScript MsgBox titled with MsgBoxTitle.
        If Session("LoginType") = "Contact" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Only Agents can change their Profile.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
        Exit Sub
' The label has no statements, so a trapped error here ends the handler with no message shown.
error_:

    End Sub


    ''' <summary>
    ''' SaveDirtyData runs first because Response.Redirect ends the request, and anything placed
    ''' after it would be skipped.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The console target comes from the ConsolePage session value rather than a fixed page
        ' name.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the page markup wires it to a control's click
    ''' event. It behaves the same as GoBackButton_Click.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub GoBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBackButton.Click
        SaveDirtyData()
        Response.Redirect("Incident.aspx")

    End Sub

    ''' <summary>
    ''' Like LinkButton2_Click, but it saves pending data first and sets Priority1Redirect instead
    ''' of OpenIncidentRedirect.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If


    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo error_
        End If

        ' Abandon discards all session values, including Tracing and LoginType, once the request
        ' ends. The redirect then sends the user to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")


        Exit Sub
error_:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when wired in markup. It reloads CompanySearch.aspx
    ''' after saving pending data.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("CompanySearch.aspx")

    End Sub

    Private Sub BusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.Click
        SaveDirtyData()
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Sites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sites.Click
        SaveDirtyData()
        Response.Redirect("Site.aspx")
    End Sub

    Private Sub Organization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.Click
        SaveDirtyData()
        Response.Redirect("Organization.aspx")

    End Sub

    Private Sub Department_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.Click
        SaveDirtyData()
        Response.Redirect("Department.aspx")

    End Sub

    ''' <summary>
    ''' Opens the contact page after saving pending company data.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SaveDirtyData()
        Response.Redirect("Contact.aspx")

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("CompanyAssociations.aspx")

    End Sub

    Private Sub BusinessUnitLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookUp.Click

        If Session("Tracing") = "False" Then
            On Error GoTo error_
        End If

        ' The selected item's Value string is converted implicitly to Long, so a non-numeric value
        ' raises an error that goes to error_ when trapping is on.
        Dim BusinessUnitID As Long

        SaveDirtyData()

        ' A single-space text marks the blank entry of the dropdown. Choosing it skips the filter
        ' and lock, but BusinessUnit.aspx is still opened. Example: a selected Value of "42"
        ' stores the criteria "BusinessUnitID = 42" and RecordLockBusinessUnitID 42.
        If BusinessUnitDropdown.SelectedItem.Text <> " " Then

            BusinessUnitID = BusinessUnitDropdown.SelectedItem.Value

            'set search criteria to open just this business unit on the screen
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitID = " & BusinessUnitID)

            'set record lock so they can do updates
            Session.Remove("RecordLockBusinessUnitID")
            Session.Add("RecordLockBusinessUnitID", BusinessUnitID)

        End If
        Session.Remove("BusinessUnitInitialLoad")
        ' Set to False whether or not a business unit was chosen, just before leaving for
        ' BusinessUnit.aspx.
        Session.Add("BusinessUnitInitialLoad", False)

        Response.Redirect("BusinessUnit.aspx")

        Exit Sub

error_:
        ' A one-argument Response.Redirect ends the request by raising ThreadAbortException, which
        ' error trapping would route here. Filtering that exception out keeps a normal redirect
        ' from being shown as an error, while any other error's text is displayed encoded.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Server.HtmlEncode(Err.Description)

    End Sub

End Class
