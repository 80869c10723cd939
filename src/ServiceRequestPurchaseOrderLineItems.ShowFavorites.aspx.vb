' Handles the button that shows the user's favourites. It looks up the logged-in user's integer id
' through the EasyAccess.biz object and stores it in session as "AgentIDInt". Agent logins read it
' from Agents and all other logins from Contact. It then switches the session from catalogue view
' to favourites view, clears the selected row and grid page, and redirects back to the page.
' Errors are shown as a script message box, but only when tracing is "False".
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region

#Region "Control Events"

    Protected Sub ShowMyFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowMyFavorites.Click



        ' Errors are routed to GotError only when Tracing is "False"; otherwise they go unhandled.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo GotError
        End If

        Dim objData As Object
        Dim objRS As ADODB.Recordset = New ADODB.Recordset

        ' The old id is removed first, so a lookup that finds no row leaves no stale id behind.
        Session.Remove("AgentIDInt")


        If Session.Item("LoginType") = "Agent" _
            Or Session.Item("LoginType") = "LDAP-Agent" Then


            objData = CreateObject("EasyAccess.biz")
            ' Replace doubles each single quote, so O'Neil becomes O''Neil and the login id stays
            ' inside the SQL string literal.
            objRS = objData.EAGet("Agents", _
                "AgentIDInt", "AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", 1, _
                "AgentIDInt Desc", _
                Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If objRS.EOF = False Then
                objRS.MoveFirst()
                If IsDBNull(objRS.Fields("AgentIDInt").Value) = False Then
                    Session.Add("AgentIDInt", objRS.Fields("AgentIDInt").Value)
                End If
            End If

            objRS.Close()

            objData = Nothing
        Else
            objData = CreateObject("EasyAccess.biz")
            objRS = objData.EAGet("Contact", _
                "Contact_ID", "ContactID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", 1, _
                "ContactID Desc", _
                Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If objRS.EOF = False Then
                objRS.MoveFirst()
                If IsDBNull(objRS.Fields("Contact_ID").Value) = False Then
                    ' Non-agent logins store Contact_ID under the same "AgentIDInt" key, so later
                    ' code reads a single key for both kinds of login.
                    Session.Add("AgentIDInt", objRS.Fields("Contact_ID").Value)
                End If
            End If

            objRS.Close()

            objData = Nothing

        End If


        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", True)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")

        Session.Remove("PurchaseOrderLineitemDatagridPage")

        ' Response.Redirect ends the request by raising ThreadAbortException, which On Error sends
        ' to GotError.
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")

GotError:
        ' The abort from the redirect is ignored here. Double quotes are doubled and CR/LF become
        ' spaces, so the message fits inside one VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub


    End Sub

#End Region

End Class
