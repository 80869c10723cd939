' Drives the page that lists the impacted areas tied to the problem held in session and lets the
' user pick one to edit. BindData asks the business object created from the EasyAccess.biz ProgID
' for that problem's ImpactedArea rows, copies the ADO recordset into a DataSet and rebuilds the
' grid columns on each call. Paging and row clicks keep their state in session keys, then either
' rebind or redirect back to this page. Most navigation buttons call SaveDirtyData before
' redirecting to a sibling problem page, while the new and clear actions call ClearDirtyData
' instead. Most handlers trap errors with On Error GoTo L0 only when the session Tracing value is
' "False"; otherwise errors surface.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports ADODB
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI.WebControls

Imports System.Resources
Imports System.Web.UI
Imports System.Web.UI.HTMLControls
Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' For LDAP logins the passed agent ID is replaced by the login type itself, so every such user
    ''' is checked under one shared identity. The business object gives the answer, and a trapped
    ''' error leaves the function's default of False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

ErrorTrap:
        ' With Tracing set to "False", any runtime error jumps to L0 and the function returns its
        ' default value; any other Tracing value lets the error propagate.
        If Session("Tracing") = "False" Then On Error GoTo L0

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim EACheckPermissions As Object = CreateObject("EasyAccess.biz")
        CheckPermissions = EACheckPermissions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        EACheckPermissions = Nothing
L0:
    End Function
#End Region

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        ' Abandoning the session drops every session key, so later pages find no login or record
        ' lock.
        Session.Abandon()
        Response.Redirect("Login.aspx")

L0:
    End Sub

    ''' <summary>
    ''' Looks the login ID up first among agents, then among LDAP logins. No row in either table, or
    ''' a Status of "Logged Out", yields False; a trapped error also leaves False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        Dim StillLoggedInRS As ADODB.Recordset
        Dim wrkAgentID As String

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        ' Single quotes are doubled so that an ID such as O'Neil stays inside the quoted filter
        ' literal as O''Neil.
        wrkAgentID = Replace(Session("LoginID"), "'", "''")
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        StillLoggedInRS = bizObject.EAGet("Agents", "Status", "AgentID ='" & _
                  wrkAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If StillLoggedInRS.EOF = True Then
            StillLoggedIn = False
            StillLoggedInRS.Close()
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            StillLoggedInRS = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & _
                      wrkAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If StillLoggedInRS.EOF = True Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps a null Status from being compared to text. In this LDAP branch a
                ' null Status counts as still logged in.
                If Not IsDBNull(StillLoggedInRS.Fields("Status").Value) AndAlso StillLoggedInRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            StillLoggedInRS.MoveFirst()
            ' In the agent table a null Status counts as logged out.
            If IsDBNull(StillLoggedInRS.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If StillLoggedInRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        StillLoggedInRS.Close()

        bizObject = Nothing

L0:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        ' SaveDirtyData runs before the redirect. Most navigation handlers below keep this same
        ' save-then-redirect order.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

L0:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

L0:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        ' The target page is read from session, so this goes to whichever console page was stored
        ' there.
        Response.Redirect(Session("ConsolePage"))

L0:
    End Sub


    Private Sub Worklogs_Click(sender As Object, e As System.EventArgs) Handles Worklogs.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemWorklog.aspx")

L0:
    End Sub

    Private Sub AttachmentsButton_Click(sender As Object, e As System.EventArgs) Handles AttachmentsButton.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")

L0:
    End Sub

    Private Sub Associations_Click(sender As Object, e As System.EventArgs) Handles Associations.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")

L0:
    End Sub

    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemButton.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("Problem.aspx")

L0:
    End Sub

    Private Sub Finances_Click(sender As Object, e As System.EventArgs) Handles Finances.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemFinance.aspx")

L0:
    End Sub


    Private Sub ApprovalsButton_Click(sender As Object, e As System.EventArgs)

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemApprovals.aspx")

L0:
    End Sub


    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The highlight is a row index within one page, so it is dropped when the page changes.
        ' The new index is kept in session, and BindData is called again to fill the grid for that
        ' page.
        Session.Remove("HighlightedProblemImpactedArea")
        Session.Remove("ProblemImpactedAreaPageIndex")
        Session.Add("ProblemImpactedAreaPageIndex", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

    Public Sub DataGrid1_Click(sender As Object, e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim ImpactedAreaID As String

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        ' Only the ID button column carries this command name, which BindData assigns.
        If e.CommandName = "ImpactedAreaID_Click" Then
            ' DataKeys is indexed by the row's position on the current page and gives that row's
            ' key.
            ImpactedAreaID = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedProblemImpactedArea")
            Session.Add("HighlightedProblemImpactedArea", e.Item.ItemIndex)
            Session.Remove("RecordLockProblemImpactedAreaID")
            Session.Add("RecordLockProblemImpactedAreaID", ImpactedAreaID)

            ' Redirecting to this same page starts a new request that carries the highlighted row
            ' index and the chosen impacted area ID in session.
            Response.Redirect("ProblemImpactedAreas.aspx")

        End If

L0:
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. Without a problem ID in session, nothing is
    ''' bound.
    ''' </summary>
    Public Sub BindData()

        Dim ImpactedAreaRS As New ADODB.Recordset
        Dim MyCol As BoundColumn
        Dim MyCol1 As BoundColumn
        Dim MyCol2 As BoundColumn
        Dim MyCol3 As BoundColumn
        Dim MyCol4 As BoundColumn
        Dim column As ButtonColumn
        Dim sqlstmt As String
        Dim rowcount As Object
        Dim intPageRecordCnt As Integer
        Dim iCurRecStart As Integer
        Dim iCurRecEnd As Integer

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        If IsNothing(Session("RecordLockProblemID")) Then
            Exit Sub
        End If

        sqlstmt = "EAModule = 'Problem' AND EAModuleID = " & Session("RecordLockProblemID")

        Dim maxrows As Object = Session("MaxRows")
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        ' Columns are aliased C1 to C6 so the grid can bind by alias, and C6 repeats the ID for a
        ' hidden column. Up to 9999 rows are fetched in ascending ID order.
        ImpactedAreaRS = bizObject.EAGet("ImpactedArea", "ImpactedAreaID as C1, Company as C2, BusinessUnit as C3, Status as C4, Description as C5, ImpactedAreaID as C6", sqlstmt, 9999, "ImpactedAreaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        rowcount = ImpactedAreaRS.RecordCount

        Dim MyDA As OleDbDataAdapter = New OleDbDataAdapter()
        Dim MyDS As DataSet = New DataSet()
        ' The OleDbDataAdapter overload that takes an ADO Recordset copies its rows into a table
        ' named Results, which the grid binds to.
        MyDA.Fill(MyDS, ImpactedAreaRS, "Results")


        ' Columns are cleared first so that repeated binds, such as after paging, do not stack
        ' duplicate columns.
        DataGrid1.Columns.Clear()

        ' ImpactedAreaID, Company, BusinessUnit, Status, Description
        column = New ButtonColumn
        ' Each header text comes from an Application entry whose key is the session language, a
        ' space and a label.
        column.HeaderText = Application(Session("Language") & " ID")
        column.DataTextField = "C1"
        ' DataGrid1_Click matches this command name to act on an ID click.
        column.CommandName = "ImpactedAreaID_Click"
        column.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(column)

        MyCol2 = New BoundColumn
        MyCol2.HeaderText = Application(Session("Language") & " Company")
        MyCol2.DataField = "C2"
        DataGrid1.Columns.Add(MyCol2)

        MyCol1 = New BoundColumn
        MyCol1.HeaderText = Application(Session("Language") & " Business Unit")
        MyCol1.DataField = "C3"
        DataGrid1.Columns.Add(MyCol1)

        MyCol = New BoundColumn
        MyCol.HeaderText = Application(Session("Language") & " Status")
        MyCol.DataField = "C4"
        DataGrid1.Columns.Add(MyCol)


        MyCol3 = New BoundColumn
        MyCol3.HeaderText = Application(Session("Language") & " Description")
        MyCol3.DataField = "C5"
        DataGrid1.Columns.Add(MyCol3)


        MyCol4 = New BoundColumn
        MyCol4.HeaderText = Application(Session("Language") & " ID")
        MyCol4.DataField = "C6"
        MyCol4.Visible = False
        DataGrid1.Columns.Add(MyCol4)

        For Each descRow As DataRow In MyDS.Tables(0).Rows
            ' Descriptions are HTML-encoded before binding so any markup stored in them shows as
            ' text. Null values are left unchanged.
            If Not IsDBNull(descRow("C5")) Then descRow("C5") = HttpUtility.HtmlEncode(descRow("C5").ToString())
        Next

        DataGrid1.DataSource = MyDS.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A search string that starts with 1=2 leaves the count label blank instead of showing
            ' the no-results message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else

            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            DataGrid1.Visible = True
            intPageRecordCnt = DataGrid1.CurrentPageIndex + 1
            ' The record range assumes five rows per page. For page index 2, (3*5)-4 = 11; with 3
            ' items shown the label reads 11-13 of the total.
            intPageRecordCnt = (intPageRecordCnt * 5) - 4
            iCurRecStart = intPageRecordCnt
            iCurRecEnd = intPageRecordCnt + DataGrid1.Items.Count - 1

            ' The total is the RecordCount of the full recordset, not the number of rows on this
            ' page.
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & iCurRecStart & "-" & iCurRecEnd & " " & Application(Session("Language") & " Of") & " " & rowcount
            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If

        MyDA.Dispose()

        bizObject = Nothing

L0:
    End Sub

    Private Sub Whiteboard_Click(sender As Object, e As System.EventArgs)
        ' Unlike the other navigation handlers, this one has no error trap and no SaveDirtyData
        ' call.
        Response.Redirect("ProblemWorklog.aspx")
    End Sub

    Private Sub ProblemConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemConsole.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemConsole.aspx")

L0:
    End Sub


    Private Sub TasksButton_Click(sender As Object, e As System.EventArgs)

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemTasks.aspx")

L0:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")

L0:
    End Sub

    Private Sub NewProblemRequest_Click(sender As Object, e As System.EventArgs) Handles NewProblemRequest.Click

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        ' ClearDirtyData runs here in place of a save, and the StartNewProblem flag is set in
        ' session before redirecting to Problem.aspx.
        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

L0:
    End Sub

    Private Sub ClearImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearImpactedArea.Click

ErrorTrap:

        If Session("Tracing") = "False" Then On Error GoTo L0

        ' A missing LoggedIn value is treated as a timed-out session, so the user is sent to the
        ' login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ClearDirtyData()
        ClearFields()

L0:
    End Sub


    ''' <summary>
    ''' Blanks the edit form, leaves each dropdown with a single empty entry, disables delete and
    ''' removes the selected impacted area ID from session.
    ''' </summary>
    Private Sub ClearFields()

ErrorTrap:
        If Session("Tracing") = "False" Then On Error GoTo L0

        DBID.Text = ""
        Description.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        Status.Items.Clear()
        Status.Items.Add(" ")
        Status.Items(0).Text = ""

        Company.Items.Clear()
        Company.Items.Add(" ")
        Company.Items(0).Text = ""

        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = ""

        ImpactedAreaSite.Items.Clear()
        ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items(0).Text = ""

        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = ""

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = ""

        DeleteImpactedArea.Enabled = False

        Session.Remove("RecordLockProblemImpactedAreaID")
        ' The save button caption goes back to the plain Save label for the session language.
        SaveImpactedArea.Text = Application(Session("Language") & " Save")

        ' Ends with a redirect to this page, so a new request follows the reset.
        Response.Redirect("ProblemImpactedAreas.aspx")

L0:
    End Sub

End Class
