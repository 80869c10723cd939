' Cascades the receiver selections on the sla page: choosing a business unit, site or organization
' empties every list below it and refills them from the EasyAccess.biz component. Each handler
' first resets each downstream DropDownList to a single blank item at index 0. It then calls EAGet
' with a table, columns, a WHERE text built from the chosen name, a sort order and the session's
' login type, login ID and session ID, and appends one item per row whose name column is not null.
' The handlers share state only through the page controls, and the contact list is only ever
' blanked here.
Imports System
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class sla
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Refills the organization list with organizations whose SiteName matches the chosen site, and
    ''' the department list with that site's departments whose OrganizationID is 0; contact is reset
    ''' to blank. A blank or whitespace site leaves all three lists holding only their blank item.
    ''' </summary>
    Private Sub ReceiverSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiverSite.SelectedIndexChanged

        ' When tracing is off, any runtime error jumps to the Nexts label at the end, so the
        ' handler stops where it failed and lists already cleared stay cleared; any other Tracing
        ' value, including a missing key, leaves errors untrapped.
        If Session("Tracing") = "False" Then
            On Error GoTo Nexts
        End If

        ' A missing LoggedIn key sends the user to the login page with the timeout flag set.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim eaRst As New ADODB.Recordset
        Dim itemIndex As Object
        itemIndex = 0

        Dim BusinessUnit As String = Me.ReceiverBusinessUnit.SelectedItem.Text
        Dim Company As String = Me.ReceiverCompany.SelectedItem.Text
        Dim Site As String = Me.ReceiverSite.SelectedItem.Text

        Dim bizObject As Object

        ' SET ORGANIZATION IN THE RECEIVER DD
        Me.ReceiverOrganization.Items.Clear()
        ' Add followed by the Text assignment leaves one item whose text is a single space at
        ' index 0; the population loops below count from this slot.
        Me.ReceiverOrganization.Items.Add(" ")
        Me.ReceiverOrganization.Items(0).Text = " "

        ' SET DEPARTMENT IN THE RECEIVER DD
        Me.ReceiverDepartment.Items.Clear()
        Me.ReceiverDepartment.Items.Add(" ")
        Me.ReceiverDepartment.Items(0).Text = " "

        ' SET CONTACT IN THE RECEIVER DD
        Me.ReceiverContact.Items.Clear()
        Me.ReceiverContact.Items.Add(" ")
        Me.ReceiverContact.Items(0).Text = " "

        ' POPULATE RECEIVER ORGANIZATION
        If Not IsNothing(Me.ReceiverSite.SelectedItem) And Trim(Site) <> "" Then
            ' itemIndex mirrors the index of the item just added. The blank sits at 0, so two
            ' non-null rows land at 1 and 2. Rows with a null name are skipped without counting,
            ' which keeps itemIndex in step with the list.
            itemIndex = 0

            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' Single quotes in the site name are doubled so the name stays inside the quoted SQL
            ' literal, e.g. Lee's becomes Lee''s.
            eaRst = bizObject.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(Site), "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An empty result skips the loop; the recordset is still closed below.
            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    If Not IsDBNull(eaRst.Fields("OrganizationName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverOrganization.Items.Add(eaRst.Fields("OrganizationName").Value)
                        Me.ReceiverOrganization.Items(itemIndex).Text = eaRst.Fields("OrganizationName").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            ' Close runs whether or not rows came back, and bizObject is released before the
            ' department query creates a fresh instance.
            eaRst.Close()
            bizObject = Nothing
        End If

        ' POPULATE RECEIVER DEPARTMENT
        If Not IsNothing(Me.ReceiverSite.SelectedItem.Text) And Trim(Site) <> "" Then
            ' Reset because the department list is a separate collection whose blank item is again
            ' at index 0.
            itemIndex = 0

            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' OrganizationID = 0 limits this to department rows at the site that carry no
            ' organization; departments filtered by organization name are loaded by the
            ' organization handler instead.
            eaRst = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "SiteName = '" & Replace(Trim(Site), "'", "''") & "' AND OrganizationID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    If Not IsDBNull(eaRst.Fields("DepartmentName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverDepartment.Items.Add(eaRst.Fields("DepartmentName").Value)
                        Me.ReceiverDepartment.Items(itemIndex).Text = eaRst.Fields("DepartmentName").Value
                        ' Department items here carry DepartmentID as their value, unlike the
                        ' organization items above, whose value stays equal to their text.
                        Me.ReceiverDepartment.Items(itemIndex).Value = eaRst.Fields("DepartmentID").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            eaRst.Close()
            bizObject = Nothing
        End If

        ' Focus moves to the organization list, the next choice in the cascade.
        SetFocus(Me.ReceiverOrganization)

' Target of the On Error jump; everything after a failure is skipped.
Nexts:
    End Sub

    ''' <summary>
    ''' Refills the department list with departments whose OrganizationName matches the chosen
    ''' organization, and blanks the contact list; the business unit, site and organization lists
    ''' above are left as they are.
    ''' </summary>
    Private Sub ReceiverOrganization_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiverOrganization.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            ' Same trap as the site handler: with tracing off, an error ends the handler at Nexti.
            On Error GoTo Nexti
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim eaRst As New ADODB.Recordset
        Dim itemIndex As Object
        itemIndex = 0

        Dim BusinessUnit As String = Me.ReceiverBusinessUnit.SelectedItem.Text
        Dim Company As String = Me.ReceiverCompany.SelectedItem.Text
        Dim Site As String = Me.ReceiverSite.SelectedItem.Text
        Dim Organization As String = Me.ReceiverOrganization.SelectedItem.Text

        Dim bizObject As Object

        ' SET DEPARTMENT IN THE RECEIVER DD
        Me.ReceiverDepartment.Items.Clear()
        ' Department is reset even when the chosen organization is blank, so picking the blank
        ' entry empties the lists below it.
        Me.ReceiverDepartment.Items.Add(" ")
        Me.ReceiverDepartment.Items(0).Text = " "

        ' SET CONTACT IN THE RECEIVER DD
        Me.ReceiverContact.Items.Clear()
        Me.ReceiverContact.Items.Add(" ")
        Me.ReceiverContact.Items(0).Text = " "

        ' POPULATE RECEIVER DEPARTMENT
        If Not IsNothing(Me.ReceiverOrganization.SelectedItem) And Trim(Organization) <> "" Then
            itemIndex = 0

            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' Only the organization name filters this query, with no site or OrganizationID
            ' condition; items get no explicit value, so each value equals its department name.
            eaRst = bizObject.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization), "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    If Not IsDBNull(eaRst.Fields("DepartmentName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverDepartment.Items.Add(eaRst.Fields("DepartmentName").Value)
                        Me.ReceiverDepartment.Items(itemIndex).Text = eaRst.Fields("DepartmentName").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            eaRst.Close()
            bizObject = Nothing
        End If

        ' Focus moves on to the department list.
        SetFocus(Me.ReceiverDepartment)

Nexti:
    End Sub



    ''' <summary>
    ''' Top of the cascade: refills sites for the chosen business unit, then organizations with
    ''' SiteID 0 and departments with both OrganizationID and SiteID 0 under that business unit.
    ''' Site, organization, department and contact are all blanked first.
    ''' </summary>
    Private Sub ReceiverBusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiverBusinessUnit.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo Nextz
        End If

        If Session("LoggedIn") Is Nothing Then
            ' Unlike the other two handlers, an expired login also abandons the session before
            ' redirecting.
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim eaRst As New ADODB.Recordset
        Dim bizObject As Object
        Dim itemIndex As Object
        itemIndex = 0

        Dim BusinessUnit As String = Me.ReceiverBusinessUnit.SelectedItem.Text
        Dim Company As String = Me.ReceiverCompany.SelectedItem.Text

        ' Site is cleared here because it depends on the business unit; the site handler never
        ' resets this list.
        Me.ReceiverSite.Items.Clear()
        Me.ReceiverSite.Items.Add(" ")
        Me.ReceiverSite.Items(0).Text = " "

        ' SET ORGANIZATION IN THE RECEIVER DD
        Me.ReceiverOrganization.Items.Clear()
        Me.ReceiverOrganization.Items.Add(" ")
        Me.ReceiverOrganization.Items(0).Text = " "

        ' SET DEPARTMENT IN THE RECEIVER DD
        Me.ReceiverDepartment.Items.Clear()
        Me.ReceiverDepartment.Items.Add(" ")
        Me.ReceiverDepartment.Items(0).Text = " "

        ' SET CONTACT IN THE RECEIVER DD
        Me.ReceiverContact.Items.Clear()
        Me.ReceiverContact.Items.Add(" ")
        Me.ReceiverContact.Items(0).Text = " "

        ' POPULATE RECEIVER SITE
        If Not IsNothing(Me.ReceiverBusinessUnit.SelectedItem) And Trim(BusinessUnit) <> "" Then
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' Site items keep their name as value, and the site handler reads the chosen site back
            ' through SelectedItem.Text.
            eaRst = bizObject.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(BusinessUnit, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' SET SiteName IN THE RECEIVER DD
            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    ' Null site names are skipped without advancing itemIndex, so each
                    ' Items(itemIndex) lookup still hits the item just added.
                    If Not IsDBNull(eaRst.Fields("SiteName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverSite.Items.Add(eaRst.Fields("SiteName").Value)
                        Me.ReceiverSite.Items(itemIndex).Text = eaRst.Fields("SiteName").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            eaRst.Close()
            bizObject = Nothing
        End If

        ' POPULATE RECEIVER ORGANIZATION
        If Not IsNothing(Me.ReceiverBusinessUnit.SelectedItem) And Trim(BusinessUnit) <> "" Then
            itemIndex = 0

            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' SiteID=0 restricts organizations to those under the business unit without a site;
            ' those matched by site name load when a site is chosen.
            eaRst = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit), "'", "''") & "' AND  SiteID=0", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    If Not IsDBNull(eaRst.Fields("OrganizationName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverOrganization.Items.Add(eaRst.Fields("OrganizationName").Value)
                        Me.ReceiverOrganization.Items(itemIndex).Text = eaRst.Fields("OrganizationName").Value
                        ' Organization items carry OrganizationID as value here, whereas the site
                        ' handler fills the same list with name-valued items.
                        Me.ReceiverOrganization.Items(itemIndex).Value = eaRst.Fields("OrganizationID").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            eaRst.Close()
            bizObject = Nothing

            ' POPULATE RECEIVER DEPARTMENT

            itemIndex = 0

            bizObject = CreateObject("EasyAccess.biz") 'Get an instance of the component

            ' Both OrganizationID = 0 and SiteID = 0 must hold, so only departments tied to
            ' neither level appear at this stage.
            eaRst = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit), "'", "''") & "' AND OrganizationID = 0 AND SiteID = 0", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not eaRst.EOF Then
                eaRst.MoveFirst()
                While Not eaRst.EOF
                    If Not IsDBNull(eaRst.Fields("DepartmentName").Value) Then
                        itemIndex = itemIndex + 1
                        Me.ReceiverDepartment.Items.Add(eaRst.Fields("DepartmentName").Value)
                        Me.ReceiverDepartment.Items(itemIndex).Text = eaRst.Fields("DepartmentName").Value
                        ' As in the site handler, department values are IDs, while the
                        ' organization handler leaves them equal to the names.
                        Me.ReceiverDepartment.Items(itemIndex).Value = eaRst.Fields("DepartmentID").Value
                    End If
                    eaRst.MoveNext()
                End While
            End If
            eaRst.Close()
            bizObject = Nothing

        End If

        ' Focus lands on the site list, the next choice in the cascade.
        SetFocus(Me.ReceiverSite)
' Target of the On Error jump for this handler.
Nextz:
    End Sub

End Class
