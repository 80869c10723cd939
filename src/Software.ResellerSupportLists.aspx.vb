Imports ADODB

Partial Public Class Software
    Inherits System.Web.UI.Page

    Private Sub Reseller_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reseller.SelectedIndexChanged

        Dim strSelect As String

        'always turn on error trapping
        If Session("Tracing") = "False" Then On Error GoTo L0

        Dim vBiz As Object
        Dim rsTemp As New ADODB.Recordset

        If IsNothing(Reseller.SelectedItem) = False Then

            'save any existing selection
            If IsNothing(ResellerContact.SelectedItem) = False Then
                If Trim(ResellerContact.SelectedItem.Text) <> "" Then
                    strSelect = ResellerContact.SelectedItem.Text
                End If
            End If

            'get additional contact names
            ResellerContact.Items.Clear()
            ' The kept contact goes in first, so the list opens with it as the chosen item, ahead
            ' of the blank entry.
            ResellerContact.Items.Add(strSelect)

            'add a blank Item
            ResellerContact.Items.Add(" ")

            ' The filter puts the company name inside single quotes, so quotes within the name are
            ' doubled first.
            vBiz = CreateObject("EasyAccess.biz")

            'get all contacts from the selected client
            rsTemp = vBiz.EAGet("Contact", _
                "ContactID", "CompanyName = '" & Replace(Reseller.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsTemp.EOF = False Then rsTemp.MoveFirst()

            While rsTemp.EOF = False

                If IsDBNull(rsTemp.Fields("ContactID").Value) = False Then
                    ' The query sorts rows by ContactID ascending, so comparing with the previous
                    ' ID skips repeated IDs. Every row is also compared with the kept selection in
                    ' the first list item, so that contact is not listed twice.
                    If strSelect <> rsTemp.Fields("ContactID").Value AndAlso ResellerContact.Items(0).Text <> rsTemp.Fields("ContactID").Value Then

                        ResellerContact.Items.Add(rsTemp.Fields("ContactID").Value)
                    End If

                    ' Remember this ID for the next row's comparison. Null IDs leave the last
                    ' remembered value unchanged.
                    strSelect = rsTemp.Fields("ContactID").Value
                End If

                rsTemp.MoveNext()
            End While

            rsTemp.Close()

            vBiz = Nothing

            'clear recordset
            rsTemp = Nothing

        End If

        SetFocus(ResellerContact)

' Errors jump here only when tracing is "False", so the focus call is skipped. With tracing on,
' errors are raised to the caller.
L0:
    End Sub


    ''' <summary>
    ''' This mirrors the reseller handler for the support lists. Change both together.
    ''' </summary>
    Private Sub Support_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Support.SelectedIndexChanged

        Dim strSelect As String

        'always turn on error trapping
        If Session("Tracing") = "False" Then On Error GoTo L0

        Dim vBiz As Object
        Dim rsTemp As New ADODB.Recordset

        If IsNothing(Support.SelectedItem) = False Then

            'save any existing selection
            If IsNothing(SupportContact.SelectedItem) = False Then
                If Trim(SupportContact.SelectedItem.Text) <> "" Then
                    strSelect = SupportContact.SelectedItem.Text
                End If
            End If

            'get additional contact names
            SupportContact.Items.Clear()
            SupportContact.Items.Add(strSelect)

            'add a blank Item
            SupportContact.Items.Add(" ")

            vBiz = CreateObject("EasyAccess.biz")

            'get all contacts from the selected client
            rsTemp = vBiz.EAGet("Contact", _
                "ContactID", "CompanyName = '" & Replace(Support.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsTemp.EOF = False Then rsTemp.MoveFirst()

            While rsTemp.EOF = False

                If IsDBNull(rsTemp.Fields("ContactID").Value) = False Then
                    If strSelect <> rsTemp.Fields("ContactID").Value AndAlso SupportContact.Items(0).Text <> rsTemp.Fields("ContactID").Value Then

                        SupportContact.Items.Add(rsTemp.Fields("ContactID").Value)
                    End If

                    strSelect = rsTemp.Fields("ContactID").Value
                End If

                rsTemp.MoveNext()
            End While

            rsTemp.Close()

            vBiz = Nothing

            'clear recordset
            rsTemp = Nothing

        End If

        SetFocus(SupportContact)

L0:
    End Sub

    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)

        'Build the clientID of the control like the one in ASP.NET, this is really important because
        'There might be a Master Page. The Master Page may add things the ClientID your passing.
        'Name like 'ctl0011_txtUserName'. The ClientID will ensure the correct control is seleced.
        Dim focusScript As String = "<script language='javascript'>" & _
        "document.getElementById('" + ctrl.ClientID + "').focus();" & _
        "</script>"

        ' A second script registered under the key "FocusScript" in the same request is ignored,
        ' so only the first focus call takes effect.
        Me.Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
