' Navigation handlers for the requisition search page, plus a check of whether the current login
' is still active. Most handlers redirect to another page, and some first set session flags that
' the target page reads. When Session("Tracing") is "False", each guarded routine sends any
' runtime error to a label that quietly exits. Otherwise errors are raised normally. StillLoggedIn
' asks the EasyAccess.biz object for the login's status and falls back from the Agents source to
' the LDAPLogin source.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ADODB

Partial Class RequisitionSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns False when no status row exists in either source, or when the status is "Logged
    ''' Out". If an error is caught before a value is assigned, it returns the Boolean default,
    ''' False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim escapedLoginID As String

        Dim agentStatus As Recordset
        Dim bizObject As Object

        ' Doubles single quotes so the ID is safe inside the quoted filter literal; for example
        ' ab'c becomes ab''c.
        escapedLoginID = Replace(CType(Session("LoginID"), String), "'", "''")

        bizObject = CreateObject("EasyAccess.biz")
        agentStatus = bizObject.EAGet("Agents", "Status", "AgentID ='" & escapedLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' No Agents row, so close that recordset and repeat the lookup against LDAPLogin with the
        ' same escaped ID.
        If agentStatus.EOF = True Then
            StillLoggedIn = False
            agentStatus.Close()
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz")
            agentStatus = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & escapedLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If agentStatus.EOF = True Then
                StillLoggedIn = False
            Else
                ' In this branch a null Status counts as logged in, because only the exact text
                ' "Logged Out" returns False. AndAlso keeps the comparison from running on DBNull.
                If Not IsDBNull(agentStatus.Fields("Status").Value) AndAlso agentStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            agentStatus.MoveFirst()
            ' In the Agents branch, a null Status counts as logged out.
            If IsDBNull(agentStatus.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If agentStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset was opened last, either the Agents one or the LDAPLogin one.
        agentStatus.Close()
        bizObject = Nothing

' The normal path also falls through to this label. The state check stops the close from running a
' second time on a recordset that is already closed.
ErrorHandler:
        If Not agentStatus Is Nothing AndAlso agentStatus.State <> ObjectStateEnum.adStateClosed Then agentStatus.Close()

        Exit Function

    End Function

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangeProfile.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Each key is removed and then added again so the value is replaced. The two flags are set
        ' opposite to each other so that only one mode reaches RequisitionSearch.aspx.
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' This is the mirror of LinkButton2_Click: the pending flag becomes "True" and the other
        ' flag becomes "False".
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Sets the flag before redirecting so that Requisition.aspx sees it on arrival.
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Worklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklog.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("RequisitionWorklog.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("RequisitionAttachments.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This routine has no tracing guard, so a failure here is always raised.
        Response.Redirect("RequisitionAssociations.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The destination comes from the session value, so a missing or empty ConsolePage causes
        ' an error, and that error is suppressed only when tracing is "False".
        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
        Exit Sub
    End Sub

    Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Hands the clearing work to bizClass and then releases the instance.
        Dim dozer As New bizClass

        dozer.ClearRequisitionDirtyData()
        dozer = Nothing

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub IncidentAssociations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("RequisitionAssociations.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("RequisitionConsole.aspx")

ErrorHandler:
        Exit Sub
    End Sub
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("Search.aspx")

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub ImpactedAreasButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreasButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Despite the handler's name, it goes to the purchase orders page.
        Response.Redirect("RequisitionPurchaseOrders.aspx")

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub Resolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Resolution.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' This handler's target is the approvals page.
        Response.Redirect("RequisitionApprovals.aspx")

ErrorHandler:
        Exit Sub

    End Sub

End Class
