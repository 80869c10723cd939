' Event handlers for the project worklog page. Choosing a Tier 3 entry rebuilds the Tier 4 list
' from categorization rows that match the Tier 1, 2 and 3 values. Those rows must have either no
' company or a company that is one of the logged-in agent's groups. The console and dependencies
' buttons save pending edits before redirecting. When Session("Tracing") is "False", an error
' jumps to an empty label and the handler ends quietly.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports Microsoft.VisualBasic
Imports Biz.ProjectWorklog
Imports FreeTextBoxControls

Partial Public Class ProjectWorklog
    Inherits System.Web.UI.Page


    Private Sub Tier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' A missing login sends the user to the login page with a timeout flag before any lookup
        ' runs.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim objAccess
        Dim rs As New ADODB.Recordset
        Dim strItem As String

        Dim arrParams(4)

        If Not IsNothing(Tier1.Text) And Not IsNothing(Tier2.SelectedItem) And Not IsNothing(Tier3.SelectedItem) Then
            'remembers the last database added so that repeated rows are skipped
            strItem = ""
            ' Clearing and then adding an empty item keeps a blank choice at the top of Tier 4.
            Tier4.Items.Clear()
            Tier4.Items.Add("")
            'data access component that loads the databases for the Tier 4 drop down
            objAccess = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled in every embedded value. Rows come back sorted by DB
            ' ascending, capped at 9999.
            rs = objAccess.EAGet("Categorizations", "DB", "Product = '" & Replace(Tier1.Text, "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Tier3.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Tier1.Text, "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Tier3.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then rs.MoveFirst()

            While Not rs.EOF
                'skip null values and entries equal to the previous one
                If Not IsDBNull(rs("DB").Value) Then
                    ' The sort puts equal names next to each other, so checking only the previous
                    ' value removes every duplicate. For example, A, A, B adds A then B.
                    If strItem <> rs("DB").Value Then
                        Tier4.Items.Add(rs("DB").Value())
                    End If
                    strItem = rs("DB").Value
                End If
                rs.MoveNext()
            End While

            rs.Close()
            objAccess = Nothing
        End If
        Exit Sub
Err_Handler:
    End Sub

    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Pending edits are saved before the page is left.
        SaveDirtyData()
        Response.Redirect("ProjectConsole.aspx")

        Exit Sub
Err_Handler:
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("ProjectDependencies.aspx")

        Exit Sub
Err_Handler:
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Help leaves without saving pending edits and has no error trap.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
