' Handles a grid sort click by storing the chosen sort column, its sort order and a column number
' in session state, then calling BindData. Clicking the current column again flips the order,
' while clicking a different column keeps the previous order.
Partial Class ServiceRequestConsole
    Inherits System.Web.UI.Page


    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)

        ' Errors jump to PROC_ERR, which ends the method quietly, only when tracing is "False";
        ' otherwise they are raised as usual.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If


        ' This check reads the stored column before it is overwritten below, so it must run first.
        ' With no stored order, or any value other than "Desc", the order becomes "Desc".
        If Session("ServiceRequestConsoleSearchSortColumn") = e.SortExpression Then
            If Session("ServiceRequestConsoleSearchSortOrder") = "Desc" Then
                Session.Remove("ServiceRequestConsoleSearchSortOrder")
                Session.Add("ServiceRequestConsoleSearchSortOrder", "Asc")
            Else
                Session.Remove("ServiceRequestConsoleSearchSortOrder")
                Session.Add("ServiceRequestConsoleSearchSortOrder", "Desc")
            End If

        End If

        Session.Remove("ServiceRequestConsoleSearchSortColumn")
        Session.Add("ServiceRequestConsoleSearchSortColumn", e.SortExpression)

        ' The number is cleared first, so an expression outside C1–C9 leaves no number stored. C1
        ' maps to 0, while C2 through C9 map to their own digit, so "C4" gives 4.
        Session.Remove("ServiceRequestConsoleSearchSortColumnNumber")
        If Session("ServiceRequestConsoleSearchSortColumn") = "C1" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 0)
        End If
        If Session("ServiceRequestConsoleSearchSortColumn") = "C2" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 2)
        End If
        If Session("ServiceRequestConsoleSearchSortColumn") = "C3" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 3)
        End If
        If Session("ServiceRequestConsoleSearchSortColumn") = "C4" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 4)
        End If
        If Session("ServiceRequestConsoleSearchSortColumn") = "C5" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 5)
        End If
        If Session("ServiceRequestConsoleSearchSortColumn") = "C6" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 6)
        End If

        If Session("ServiceRequestConsoleSearchSortColumn") = "C7" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 7)
        End If

        If Session("ServiceRequestConsoleSearchSortColumn") = "C8" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 8)
        End If

        If Session("ServiceRequestConsoleSearchSortColumn") = "C9" Then
            Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 9)
        End If


        ' Runs only after every session value above is set.
        BindData()
' Both normal completion and redirected errors reach this label, and nothing runs after it.
PROC_ERR:


    End Sub

End Class
