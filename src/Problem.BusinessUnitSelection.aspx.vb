' Handles navigation buttons, a paired checkbox, and cascading Business Unit, Site, Organization
' and Department dropdowns on the problem page. Each navigation handler calls SaveDirtyData and
' then redirects to another page. Changing the business unit rebuilds the Site, Organization and
' Department lists from EasyAccess.biz EAGet queries, filtered by company and business unit.
' Changing the site rebuilds Organization and Department with the site added to the filter. Every
' rebuilt list starts with a blank item at index 0, so fetched rows fill index 1 onward.
Imports System.Web.mail
Imports system.io
Imports ADODB
Imports System.Math

Partial Class Problem
    Inherits System.Web.UI.Page

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click

        ' When Session("Tracing") is exactly "False", any run-time error jumps to ErrorHandler,
        ' which just ends the handler without a message. For any other value, errors go on to the
        ' page as usual.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
    Beginning:


        ' Saving has to come before the redirect, because Response.Redirect ends the current
        ' response by default and any unsaved edits would be lost.
        SaveDirtyData()

        Response.Redirect("IncidentConsole.aspx")
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Keeps NoReproduce and YesReproduce mutually exclusive. Unchecking NoReproduce always checks
    ''' YesReproduce, so the pair never ends up with both boxes empty from this handler.
    ''' </summary>
    Private Sub NoReproduce_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoReproduce.CheckedChanged

        If NoReproduce.Checked = True Then
            YesReproduce.Checked = False
        Else
            YesReproduce.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same save-then-redirect sequence as the other navigation handlers, with only the
    ''' target page changed.
    ''' </summary>
    Private Sub ImpactedAreasButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreasButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
    Beginning:

        SaveDirtyData()

        Response.Redirect("ProblemImpactedAreas.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
    Beginning:

        SaveDirtyData()

        Response.Redirect("ProblemResolution.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub FinancesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinancesButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
    Beginning:

        SaveDirtyData()

        Response.Redirect("ProblemFinance.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
    Beginning:

        SaveDirtyData()

        Response.Redirect("ProblemAttachments.aspx")
        Exit Sub
ErrorHandler:
    End Sub


    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' With no login in session, the user is sent to the login page with a timeout flag.
        ' Response.Redirect ends the request, so the queries below do not run.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim nRecCount As Object
        Dim objbiz As Object
        Dim Rs2 As ADODB.Recordset = New ADODB.Recordset
        nRecCount = 0

        Dim BusinessUnitValue As String = Me.BusinessUnit.SelectedItem.Text
        Dim CompanyValue As String = CompanyDropDownList.SelectedItem.Text


        ' Each dependent list is reset to one blank item at index 0. nRecCount then holds the
        ' index of the item just added. For example, sites "A" and "B" give the items " ", "A",
        ' "B", and nRecCount ends at 2.
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "

        Dim sDBWhere2 As String

        ' A blank company matches rows whose CompanyID is 0 or Null. Otherwise the rows are
        ' matched by company name, with single quotes doubled, so O'Neil becomes 'O''Neil' inside
        ' the literal.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            sDBWhere2 = " (CompanyID = 0 or CompanyID is Null) "
        Else
            sDBWhere2 = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' The business unit condition is added only when one is chosen. A blank unit adds no
        ' condition here, so rows for every unit of the company match. The Site handler treats a
        ' blank unit differently.
        If Not Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
            sDBWhere2 = sDBWhere2 & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        nRecCount = 0
        objbiz = CreateObject("EasyAccess.biz")
        ' The same filter string sdbWhere2 is sent for the Site, Organization and Department
        ' queries, along with the session's login type, login ID and session ID.
        Rs2 = objbiz.EAGet("Site", "SiteName", sDBWhere2, 9999, "SiteName Asc", _
                           Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Rs2.EOF = False Then
            Rs2.MoveFirst()
            While Rs2.EOF = False
                ' Rows with a Null name are skipped without raising nRecCount, so the count stays
                ' equal to the index of the last item added.
                If IsDBNull(Rs2.Fields("SiteName").Value) = False Then
                    nRecCount = nRecCount + 1
                    SiteDropDown.Items.Add(Rs2.Fields("SiteName").Value)
                    ' Site items keep the name as both text and value. Organization and Department
                    ' items below get their ID as Value instead.
                    SiteDropDown.Items(nRecCount).Text = Rs2.Fields("SiteName").Value
                End If
                Rs2.MoveNext()
            End While
        End If

        ' The recordset is closed and the business object released before the variables are reused
        ' for the next query.
        Rs2.Close()
        objbiz = Nothing


        '----------- Code for generating dropdown "Organization"

        nRecCount = 0
        objbiz = CreateObject("EasyAccess.biz")
        Rs2 = objbiz.EAGet("Organization", "OrganizationID, OrganizationName", sDBWhere2, 9999, "OrganizationName Asc", _
                            Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Rs2.EOF = False Then
            Rs2.MoveFirst()
            While Rs2.EOF = False
                If IsDBNull(Rs2.Fields("OrganizationName").Value) = False Then
                    nRecCount = nRecCount + 1
                    Organization.Items.Add(Rs2.Fields("OrganizationName").Value)
                    Organization.Items(nRecCount).Text = Rs2.Fields("OrganizationName").Value
                    Organization.Items(nRecCount).Value = Rs2.Fields("OrganizationID").Value
                End If
                Rs2.MoveNext()
            End While
        End If

        Rs2.Close()
        objbiz = Nothing

        nRecCount = 0
        objbiz = CreateObject("EasyAccess.biz")
        Rs2 = objbiz.EAGet("Department", "DepartmentID, DepartmentName", sDBWhere2, 9999, "DepartmentName Asc", _
                           Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Rs2.EOF = False Then
            Rs2.MoveFirst()
            While Rs2.EOF = False
                If IsDBNull(Rs2.Fields("DepartmentName").Value) = False Then
                    nRecCount = nRecCount + 1
                    Department.Items.Add(Rs2.Fields("DepartmentName").Value)
                    Department.Items(nRecCount).Text = Rs2.Fields("DepartmentName").Value
                    Department.Items(nRecCount).Value = Rs2.Fields("DepartmentID").Value
                End If
                Rs2.MoveNext()
            End While
        End If

        Rs2.Close()
        objbiz = Nothing

        ' Focus moves to Site, the next level of the cascade.
        SetFocus(SiteDropDown)
        Exit Sub
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Rebuilds only Organization and Department, leaving the Site list and its current selection
    ''' as they are.
    ''' </summary>
    Private Sub SiteDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDown.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim nRecCount As Object
        Dim objbiz As Object
        Dim Rs2 As ADODB.Recordset = New ADODB.Recordset
        nRecCount = 0

        Dim sDBWhere As String

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            sDBWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            sDBWhere = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Here a blank business unit matches only rows whose BusinessUnitID is 0 or Null, not
        ' every unit of the company.
        If Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
            sDBWhere = sDBWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            sDBWhere = sDBWhere & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank site adds no condition, so the organizations and departments of every site under
        ' the chosen company and unit are listed.
        If Trim(SiteDropDown.SelectedItem.Text) = "" Then
        Else
            sDBWhere = sDBWhere & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        End If
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        ' The blank Organization item carries value 0. The blank Department item below gets an
        ' empty value instead.
        Organization.Items(0).Value = 0

        nRecCount = 0
        objbiz = CreateObject("EasyAccess.biz")
        Rs2 = objbiz.EAGet("Organization", "OrganizationID, OrganizationName", sDBWhere, 9999, "OrganizationName Asc", _
                           Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Rs2.EOF = False Then
            Rs2.MoveFirst()

            While Rs2.EOF = False
                If IsDBNull(Rs2.Fields("OrganizationName").Value) = False Then
                    nRecCount = nRecCount + 1
                    Organization.Items.Add(Rs2.Fields("OrganizationName").Value)
                    Organization.Items(nRecCount).Text = Rs2.Fields("OrganizationName").Value
                    Organization.Items(nRecCount).Value = Rs2.Fields("OrganizationID").Value

                End If
                Rs2.MoveNext()
            End While
        End If

        Rs2.Close()
        objbiz = Nothing

        Department.Items.Clear()
        ' Adding a ListItem with empty text and value puts the blank entry at index 0. Department
        ' rows then start at index 1, just as in the Organization loop.
        Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

        nRecCount = 0
        objbiz = CreateObject("EasyAccess.biz")
        Rs2 = objbiz.EAGet("Department", "DepartmentID, DepartmentName", sDBWhere, 9999, "DepartmentName Asc", _
                           Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Rs2.EOF = False Then
            Rs2.MoveFirst()
            While Rs2.EOF = False
                If IsDBNull(Rs2.Fields("DepartmentName").Value) = False Then
                    nRecCount = nRecCount + 1
                    Department.Items.Add(Rs2.Fields("DepartmentName").Value)
                    Department.Items(nRecCount).Text = Rs2.Fields("DepartmentName").Value
                    Department.Items(nRecCount).Value = Rs2.Fields("DepartmentID").Value
                End If

                Rs2.MoveNext()
            End While
        End If

        Rs2.Close()
        objbiz = Nothing

        ' Focus moves to Organization, the next level below Site.
        SetFocus(Organization)
        Exit Sub
ErrorHandler:
    End Sub

End Class
