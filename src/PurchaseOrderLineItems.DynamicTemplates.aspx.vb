' Switches the purchase order line-item page into favourites mode and builds per-row checkbox and
' quantity controls for a DataGrid. The favourites handler looks up the logged-in user's numeric
' id through a late-bound COM component and stores it in session. It then sets the view flags,
' clears row selection and grid paging state, and redirects back to the line-item page. The two
' template classes find each other's control by the fixed IDs "CheckBox1" and "TextBox1" within
' the same grid row: ticking the box enables the textbox, and unticking disables and empties it.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    Protected WithEvents ShowItemCatalogue As System.Web.UI.WebControls.Button
    Protected WithEvents ShowMyFavorites As System.Web.UI.WebControls.Button


    Protected Sub ShowMyFavorites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowMyFavorites.Click
        ' When session "Tracing" is "False", any error jumps to the empty FavouritesError label,
        ' so the handler ends quietly without redirecting; otherwise errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo FavouritesError
        End If


        Dim rsLocate As ADODB.Recordset = New ADODB.RecordsetClass

        ' Removed first so that a missing or NULL lookup result leaves no id from an earlier
        ' click.
        Session.Remove("AgentIDInt")

        ' Agent logins read AgentIDInt from Agents; every other login type reads Contact_ID from
        ' Contact, yet both are stored under the same "AgentIDInt" key.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            Dim oCmd As Object = CreateObject("EasyAccess.biz")
            ' Single quotes in the login ID are doubled before it is embedded in the filter text,
            ' so O'Neil becomes O''Neil.
            rsLocate = oCmd.EAGet("Agents", "AgentIDInt", "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'", 1, "AgentIDInt Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsLocate.EOF <> True Then
                rsLocate.MoveFirst()
                ' Make sure data is not NULL before proceeding
                If Not IsDBNull(rsLocate.Fields("AgentIDInt").Value) Then
                    Session.Add("AgentIDInt", rsLocate.Fields("AgentIDInt").Value)
                End If
            End If
            rsLocate.Close()
            oCmd = Nothing
        Else
            Dim oCmd As Object = CreateObject("EasyAccess.biz")
            rsLocate = oCmd.EAGet("Contact", "Contact_ID", "ContactID = '" + Replace(Session("LoginID"), "'", "''") + "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsLocate.EOF <> True Then
                rsLocate.MoveFirst()
                ' Make sure data is not NULL before proceeding
                If Not IsDBNull(rsLocate.Fields("Contact_ID").Value) Then
                    Session.Add("AgentIDInt", rsLocate.Fields("Contact_ID").Value)
                End If
            End If
            rsLocate.Close()
            oCmd = Nothing
        End If


        ' Each flag is removed and re-added, leaving favourites on and the catalogue off for the
        ' reloaded page.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", True)

        ' Clearing selection, highlight and grid page state makes the reloaded list start
        ' unselected on its first page.
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        Response.Redirect("PurchaseOrderLineItems.aspx")

FavouritesError:

    End Sub

    Protected Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub


End Class

Public Class DynamicCheckBoxTemplate
    Implements ITemplate

    ''' <summary>
    ''' Runs once per grid row; the ID can repeat across rows because each DataGridItem is its own
    ''' naming container, and AutoPostBack posts every toggle at once.
    ''' </summary>
    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn
        Dim cb As New CheckBox()

        AddHandler cb.CheckedChanged, AddressOf OnCheckedChanged

        cb.ID = "CheckBox1"
        cb.AutoPostBack = True

        container.Controls.Add(cb)
    End Sub

    Public Sub BindCheckBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbl As CheckBox = CType(sender, CheckBox)
        Dim container As DataGridItem = CType(lbl.NamingContainer, DataGridItem)

        If container.DataItem("Status").ToString = "Ordered" Then
        End If
    End Sub


    Private Sub OnCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)


        Dim chk As CheckBox = CType(sender, CheckBox)

        Dim row As DataGridItem = CType(chk.NamingContainer, DataGridItem)

        ' TryCast yields Nothing when the row has no TextBox1, which the check below guards.
        Dim txt = TryCast(row.FindControl("TextBox1"), TextBox)

        If Not (txt Is Nothing) Then
            If chk.Checked = True Then
                txt.Enabled = True
                txt.BackColor = System.Drawing.Color.WhiteSmoke
            Else
                ' An unticked row is greyed and emptied so it carries no quantity.
                txt.Enabled = False
                txt.BackColor = System.Drawing.Color.Gainsboro
                txt.Text = ""
            End If
        End If
    End Sub


End Class

Public Class DynamicTextBoxTemplate
    Implements ITemplate

    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn
        Dim tb As New TextBox()

        AddHandler tb.TextChanged, AddressOf CheckQuantity

        tb.ID = "TextBox1"
        tb.Width = Unit.Pixel(40)

        ' Starts disabled and grey to match an unticked checkbox; only the checkbox handler
        ' enables it.
        tb.Enabled = False
        tb.BackColor = System.Drawing.Color.Gainsboro


        container.Controls.Add(tb)
    End Sub

    Public Sub CheckQuantity(ByVal sender As Object, ByVal e As EventArgs)


        Dim txt As TextBox = CType(sender, TextBox)
        Dim curerow As DataGridItem = CType(txt.NamingContainer, DataGridItem)
        Dim chk = TryCast(curerow.FindControl("CheckBox1"), CheckBox)

        ' Empty or non-numeric text such as "abc" turns the box red, while "3" shows it as valid.
        If Not IsNumeric(txt.Text) Then
            txt.BackColor = System.Drawing.Color.Tomato
        Else
            txt.BackColor = System.Drawing.Color.WhiteSmoke
        End If


        ' An unticked row overrides the colour set above and discards any typed text.
        If Not (chk Is Nothing) Then
            If chk.Checked <> True Then
                txt.BackColor = System.Drawing.Color.Gainsboro
                txt.Text = ""
            End If
        End If


    End Sub


    Public Sub BindTextBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim text As TextBox = CType(sender, TextBox)
        Dim container As DataGridItem = CType(text.NamingContainer, DataGridItem)


    End Sub
End Class
