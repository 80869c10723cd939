' Fills the Incident page's input controls with default values read through a late-bound business
' object. Global defaults are applied first, then the logged-in agent's own defaults, so an agent
' row overwrites the global row for the same field. For each list control the first item is
' selected and its text and value are overwritten with the stored default; no existing item is
' searched for. A startup script helper moves browser focus, and a department change uses it to
' focus the asset list.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Net.mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Incident
    Inherits System.Web.UI.Page
    
    Sub SetDefaultValues()
        ' When Session("Tracing") is "False", any runtime error jumps to TracingOff and ends the
        ' sub silently, keeping whatever defaults were already applied. Otherwise errors propagate
        ' to the caller.
        If Session("Tracing") = "False" Then On Error GoTo TracingOff
        
        Dim oData As DataSet
        Dim oRow As DataRow
        Dim oClass As Object
        ' The object is created from a ProgID and held as Object, so EAGet is bound at run time
        ' and its signature is not checked when compiling.
        oClass = CreateObject("BizClass.NET")
        
        ' Reads up to 99999 rows of the DefaultValues table with the arguments table, columns,
        ' filter, row limit, sort order and session identity. Only Global rows for Incident.aspx
        ' are read, in ascending DefaultValuesID order, so if a field appears twice the later row
        ' wins.
        oData = oClass.EAGet("DefaultValues", "DefaultField, DefaultValue, AgentID", "AgentID = 'Global' and EAModule = 'Incident.aspx' ", 99999, "DefaultValuesID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        For Each oRow In oData.Tables(0).Rows
            ' A row is skipped if either its field name or its value is null. And does not
            ' short-circuit, so both checks always run.
            If Not IsDbNull(oRow.Item("DefaultField")) And Not IsDbNull(oRow.Item("DefaultValue")) Then
                ' The field name is upper-cased before comparing, so "Priority", "priority" and
                ' "PRIORITY" all match here.
                If UCase(oRow.Item("DefaultField").ToString()) = "PRIORITY" Then
                    ' Selecting index 0 and then rewriting that item changes the first option in
                    ' the list itself, so the option shown there before is lost. With an empty
                    ' list SelectedItem is Nothing and the next assignment raises an error.
                    Priority.SelectedIndex = 0
                    Priority.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Priority.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "STATUS" Then
                    Status.SelectedIndex = 0
                    Status.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Status.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "SLA" Then
                    Sla.SelectedIndex = 0
                    Sla.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Sla.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "IMPACT" Then
                    Impact.SelectedIndex = 0
                    Impact.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Impact.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "URGENCY" Then
                    Urgency.SelectedIndex = 0
                    Urgency.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Urgency.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "SERVICETYPE" Then
                    ServiceType.SelectedIndex = 0
                    ServiceType.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    ServiceType.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "ASSIGNEDTOGROUP" Then
                    AssignedToGroup.SelectedIndex = 0
                    AssignedToGroup.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    AssignedToGroup.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "ASSIGNEDTO" Then
                    AssignedTo.SelectedIndex = 0
                    AssignedTo.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    AssignedTo.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                
                ' The tier fields map to the Product, Version, Platform and Database lists, in
                ' that order from TIER1 to TIER4.
                If UCase(oRow.Item("DefaultField").ToString()) = "TIER1" Then
                    Product.SelectedIndex = 0
                    Product.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Product.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "TIER2" Then
                    Version.SelectedIndex = 0
                    Version.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Version.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "TIER3" Then
                    Platform.SelectedIndex = 0
                    Platform.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Platform.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "TIER4" Then
                    Database.SelectedIndex = 0
                    Database.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Database.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If

                ' Text boxes take the value directly, with no list item involved.
                If UCase(oRow.Item("DefaultField").ToString()) = "SUMMARY" Then
                    Summary.Text = oRow.Item("DefaultValue").ToString()
                End If

                If UCase(oRow.Item("DefaultField").ToString()) = "RESOLUTION" Then
                    Resolution.Text = oRow.Item("DefaultValue").ToString()
                End If
            End If
        Next
        
        ' The global result is disposed and the object reference dropped before a fresh object is
        ' created for the agent query.
        oData.Dispose()
        oClass = Nothing
        
        oClass = CreateObject("BizClass.NET")
        
        ' Single quotes in the login ID are doubled so it stays inside the quoted literal. For
        ' example, O'Neil becomes O''Neil. Like the global query, only rows for Incident.aspx are
        ' read.
        oData = oClass.EAGet("DefaultValues", "DefaultField, DefaultValue, AgentID", _
            "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Incident.aspx' ", 99999, "DefaultValuesID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' This pass handles fewer fields than the global pass. SLA, IMPACT, URGENCY and
        ' SERVICETYPE are set only from Global rows.
        For Each oRow In oData.Tables(0).Rows
            If Not IsDbNull(oRow.Item("DefaultField")) And Not IsDbNull(oRow.Item("DefaultValue")) Then
                ' Example: a Global row sets Priority to 3 and the agent has a row setting it to
                ' 1. The first pass writes "3" into the first item, then this pass overwrites it,
                ' so "1" is shown.
                If UCase(oRow.Item("DefaultField").ToString()) = "PRIORITY" Then
                    Priority.SelectedIndex = 0
                    Priority.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Priority.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "STATUS" Then
                    Status.SelectedIndex = 0
                    Status.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Status.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "ASSIGNEDTOGROUP" Then
                    AssignedToGroup.SelectedIndex = 0
                    AssignedToGroup.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    AssignedToGroup.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "ASSIGNEDTO" Then
                    AssignedTo.SelectedIndex = 0
                    AssignedTo.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    AssignedTo.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "TIER1" Then
                    Product.SelectedIndex = 0
                    Product.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Product.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "TIER2" Then
                    Version.SelectedIndex = 0
                    Version.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Version.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "TIER3" Then
                    Platform.SelectedIndex = 0
                    Platform.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Platform.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "TIER4" Then
                    Database.SelectedIndex = 0
                    Database.SelectedItem.Text = oRow.Item("DefaultValue").ToString()
                    Database.SelectedItem.Value = oRow.Item("DefaultValue").ToString()
                End If
                ' As in the global pass, the agent's value replaces any Summary or Resolution text
                ' set earlier.
                If UCase(oRow.Item("DefaultField").ToString()) = "SUMMARY" Then
                    Summary.Text = oRow.Item("DefaultValue").ToString()
                End If
                If UCase(oRow.Item("DefaultField").ToString()) = "RESOLUTION" Then
                    Resolution.Text = oRow.Item("DefaultValue").ToString()
                End If
            End If
        Next
        
        oData.Dispose()
        oClass = Nothing
' Reached both at the normal end and, when tracing is off, after an error. In the error case the
' disposal steps above may have been skipped.
TracingOff:
    End Sub

    Private Sub SetFocus(ByVal ctrl As Control)
        ' The control's ClientID is used because that is the id rendered in the browser, which can
        ' differ from the server-side ID inside naming containers.
        Dim focusScript As String = "<script language='javascript'>" & "document.getElementById('" + ctrl.ClientID + "').focus();" & "</script>"
        ' The script is registered under the fixed key "FocusScript", so once a script with this
        ' key is registered in a request, later calls with the same key do not add another.
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub
    
    Private Sub Department_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
        ' After the department selection changes, focus moves to the asset list in the rendered
        ' page.
        SetFocus(AssetDropDownList)
    End Sub

End Class
