Imports System
Imports System.Web.UI.WebControls
Partial Public Class c
    Inherits System.Web.UI.Page

    Private Sub Department_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged

        ' Only a Session("Tracing") value of exactly "False" installs the handler. The
        ' ErrorHandler label below has no statements, so any error then ends this handler quietly
        ' and leaves the lists as far as they were built. Any other value lets errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Response.Redirect with one argument ends the request, so nothing below runs for an
        ' expired session.
        If Session("LoggedIn") Is Nothing Then
          Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' intCount is the index of the item just added to AssignedTo. It starts at 0 because index
        ' 0 holds the blank entry added below.
        Dim rstTemp As New ADODB.Recordset
        Dim intCount As Object
        Dim objGeneral As Object
        intCount = 0
        Dim strBusinessUnit, strCompany, strSite, strOrganization, strDepartment As String
        ' All five selections are read as display text, and the query below matches on names
        ' rather than IDs.
        strBusinessUnit = BusinessUnit.SelectedItem.Text
        strCompany = Company.SelectedItem.Text
        strSite = ComponentSite.SelectedItem.Text
        strOrganization = Organization.SelectedItem.Text
        strDepartment = Department.SelectedItem.Text

        ' The list is rebuilt from scratch on every department change. The leading blank stays at
        ' index 0 so that no contact is selected by default.
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "

        If Not IsNothing(Department.SelectedItem) And Trim(strDepartment) <> "" Then

            intCount = 0
            objGeneral = CreateObject("EasyAccess.biz")
            ' A contact matches when its company equals the selected one and each of business
            ' unit, site, organization and department either equals the selection or is NULL.
            ' Contacts with no department therefore still appear. Quotes are doubled, so a company
            ' named O'Neil is sent as 'O''Neil'.
            rstTemp = objGeneral.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(strCompany, "'", "''") & "' and (BusinessUnitName = '" & Replace(strBusinessUnit, "'", "''") & "' OR BusinessUnitName IS NULL )and (SiteName = '" & Replace(strSite, "'", "''") & "'OR SiteName IS NULL) and (OrganizationName = '" & Replace(strOrganization, "'", "''") & "' OR OrganizationName IS NULL) and (DepartmentName = '" & Replace(strDepartment, "'", "''") & "' OR DepartmentName IS NULL)", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                Do While rstTemp.EOF = False
                    ' A NULL ContactID is skipped without advancing intCount, which keeps
                    ' Items(intCount) on the entry just added. For example, after rows A, NULL, B
                    ' the items are blank, A, B at indexes 0, 1 and 2.
                    If Not IsDBNull(rstTemp.Fields("ContactID").Value) Then
                        intCount = intCount + 1
                        AssignedTo.Items.Add(rstTemp.Fields("ContactID").Value)
                        AssignedTo.Items(intCount).Text = rstTemp.Fields("ContactID").Value
                    End If
                    rstTemp.MoveNext()
                Loop
            End If
            ' The recordset is closed whether or not any rows came back.
            rstTemp.Close()
            objGeneral = Nothing

        End If

        ' SetFocus puts the cursor on the list that was just rebuilt.
        SetFocus(AssignedTo)


Exit Sub
ErrorHandler:

End Sub

    ''' <summary>
    ''' Rebuilds StatusReason from the reasons stored for the selected status within the Component
    ''' module, sorted by Reason. It follows the same blank-first, skip-NULL indexing as the
    ''' department handler.
    ''' </summary>
    Private Sub Status_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
          Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rstTemp As New ADODB.Recordset
        Dim intCount As Object
        Dim objGeneral As Object
        intCount = 0
        Dim strStatus As String
        strStatus = Status.SelectedItem.Text

        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = " "

        If Not IsNothing(Status.SelectedItem) And Trim(strStatus) <> "" Then

            ' intCount again tracks the index of the last added reason, with index 0 kept for the
            ' blank.
            intCount = 0
            objGeneral = CreateObject("EasyAccess.biz")
            rstTemp = objGeneral.EAGet("StatusReason", "Reason", "Status = '" & Replace(strStatus, "'", "''") & "' AND EAModule = 'Component'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                Do While rstTemp.EOF = False
                    If Not IsDBNull(rstTemp.Fields("Reason").Value) Then
                        intCount = intCount + 1
                        StatusReason.Items.Add(rstTemp.Fields("Reason").Value)
                        StatusReason.Items(intCount).Text = rstTemp.Fields("Reason").Value
                    End If
                    rstTemp.MoveNext()
                Loop
            End If
            rstTemp.Close()
            objGeneral = Nothing

        End If

        SetFocus(StatusReason)


Exit Sub
ErrorHandler:

End Sub

    ''' <summary>
    ''' Rebuilds the Type list from the types of the selected class within the Component module.
    ''' Type is written in brackets because it is also a Visual Basic keyword.
    ''' </summary>
    Private Sub ComponentClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComponentClass.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
          Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rstTemp As New ADODB.Recordset
        Dim intCount As Object
        Dim objGeneral As Object
        intCount = 0
        Dim strClass As String
        strClass = ComponentClass.SelectedItem.Text

        [Type].Items.Clear()
        [Type].Items.Add(" ")
        [Type].Items(0).Text = " "

        ' A blank class leaves Type holding only the blank entry.
        If Not IsNothing(ComponentClass.SelectedItem) And Trim(strClass) <> "" Then

            intCount = 0
            objGeneral = CreateObject("EasyAccess.biz")
            rstTemp = objGeneral.EAGet("Type", "Type", "Class = '" & Replace(strClass, "'", "''") & "' AND EAModule = 'Component'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                Do While rstTemp.EOF = False
                    If Not IsDBNull(rstTemp.Fields("Type").Value) Then
                        intCount = intCount + 1
                        [Type].Items.Add(rstTemp.Fields("Type").Value)
                        [Type].Items(intCount).Text = rstTemp.Fields("Type").Value
                    End If
                    rstTemp.MoveNext()
                Loop
            End If
            rstTemp.Close()
            objGeneral = Nothing

        End If

        SetFocus([Type])


Exit Sub
ErrorHandler:

End Sub

	Private Sub InitializeComponent()

	End Sub

    ''' <summary>
    ''' Page_Init only calls InitializeComponent.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Navigates to the asset console. Unsaved form values are not stored first, unlike the View
    ''' buttons below.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")

    End Sub
    Private Sub LockComponent()

    End Sub

    ''' <summary>
    ''' Prepares session state for Company.aspx and then navigates there. The user first needs Read
    ''' permission on the Contact module.
    ''' </summary>
    Private Sub ViewCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewCompany.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The message is a VBScript MsgBox written into ErrorMessage. Its text is looked up in
        ' Application under the language plus the phrase, and the handler then exits without
        ' touching session state.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        Dim lngCompanyID As Long
        Dim strCompany As String
        Dim objGeneral As Object
        Dim rstTemp As ADODB.Recordset

        ' A chosen company becomes a partial-match search. For example, "Main" gives CompanyName
        ' Like '%Main%'. With no company, the criterion "1=1" lists every company.
        If Trim(Company.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Company.SelectedItem.Text, "'", "''") & "%'")

            rstTemp = New ADODB.Recordset
            strCompany = Company.SelectedItem.Text
            objGeneral = CreateObject("EasyAccess.biz")
            rstTemp = objGeneral.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(strCompany, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                ' If several companies share the name, only the first row's CompanyID is stored.
                ' When no row matches, any earlier RecordLockCompanyID stays in the session.
                lngCompanyID = rstTemp.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lngCompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            rstTemp.Close()
            objGeneral = Nothing
        Else
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If

        ' These keys set the Company page's grid to companies, clear its highlighted row and page
        ' index, and mark it as not loaded initially.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        ' The form's values are stored before leaving the page, so Page_Load can restore them with
        ' RestoreDirtyData on the next first load.
        SaveDirtyData()

        ' The redirect must come last because it ends the request.
        Response.Redirect("Company.aspx")
Exit Sub
ErrorHandler:

    ' Response.Redirect raises ThreadAbortException, and that exception reaches this handler when
    ' tracing is "False". Skipping it keeps a normal redirect from showing as an error. Double
    ' quotes are doubled and line breaks turned into spaces so the description fits in one
    ' VBScript string literal.
    If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
End Sub
    ''' <summary>
    ''' Same flow as ViewCompany, for Business Unit. The user still needs Read permission on the
    ''' Contact module.
    ''' </summary>
    Private Sub ViewBusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        Dim lngBusinessUnitID As Long
        Dim strBusinessUnit As String
        Dim objGeneral As Object
        Dim rstTemp As ADODB.Recordset
        rstTemp = New ADODB.Recordset
        ' Only a text of exactly one space counts as no selection. An empty text passes and yields
        ' BusinessUnitName Like '%%'.
        If BusinessUnit.SelectedItem.Text <> " " Then
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

            strBusinessUnit = BusinessUnit.SelectedItem.Text
            objGeneral = CreateObject("EasyAccess.biz")
            rstTemp = objGeneral.EAGet("BusinessUnit", "BusinessUnitID", "BusinessUnitName = '" & Replace(strBusinessUnit, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                lngBusinessUnitID = rstTemp.Fields("BusinessUnitID").Value
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", lngBusinessUnitID)
            End If
            rstTemp.Close()
            objGeneral = Nothing
        Else
            ' With no business unit, both the criterion and the stored ID are removed rather than
            ' set to "1=1". The target page then gets no filter key at all.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Remove("RecordLockBusinessUnitID")
        End If

        ' Unlike ViewCompany, no grid type, page index or highlighted row is reset here.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)

        SaveDirtyData()

        Response.Redirect("BusinessUnit.aspx")

Exit Sub
ErrorHandler:

        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same flow as ViewBusinessUnit, for the site list. It uses the ComponentSite selection and
    ''' the SiteSearchCriteria and RecordLockSiteID keys.
    ''' </summary>
    Private Sub ViewSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSite.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        Dim lngSiteID As Long
        Dim strSite As String
        Dim rstTemp As ADODB.Recordset
        rstTemp = New ADODB.Recordset
        Dim objGeneral As Object
        ' As for business units, only the single-space text is treated as no site.
        If ComponentSite.SelectedItem.Text <> " " Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(ComponentSite.SelectedItem.Text, "'", "''") & "%'")

            strSite = ComponentSite.SelectedItem.Text
            objGeneral = CreateObject("EasyAccess.biz")
            rstTemp = objGeneral.EAGet("Site", "SiteID", "SiteName = '" & Replace(strSite, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstTemp.EOF = False Then
                rstTemp.MoveFirst()
                lngSiteID = rstTemp.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", lngSiteID)
            End If
            rstTemp.Close()
            objGeneral = Nothing
        Else
            ' Clearing RecordLockSiteID means the Site page receives no site ID from this request.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If

        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

        SaveDirtyData()

        Response.Redirect("Site.aspx")
Exit Sub
ErrorHandler:

        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
