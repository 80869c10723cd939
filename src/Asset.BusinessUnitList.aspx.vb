Option Strict Off
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Asset
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the site, organization, department and assignee lists to match the newly chosen
    ''' business unit. The first three are rebuilt from one shared filter, and the assignee list
    ''' from the selected company's contacts.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        ' When tracing is off, an error jumps to ProcError and the handler exits, skipping every
        ' later step, including the Close calls.
        If Session("Tracing") = "False" Then
            On Error GoTo ProcError
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim oRst As ADODB.Recordset
        oRst = New ADODB.Recordset
        Dim strBusinessUnitName As String
        Dim strCompanyName As String
        Dim lIndex As Object
        Dim strWhere As String
        Dim oBiz As Object
        Dim strContact As String
        Dim strCurrent As String

        lIndex = 0
        strBusinessUnitName = Me.BusinessUnit.SelectedItem.Text
        strCompanyName = Me.Company.SelectedItem.Text
        ' Each lower list is reset to a single placeholder at index 0, so lIndex can track the
        ' index of every item added after it.
        AssetSite.Items.Clear()
        AssetSite.Items.Add(" ")
        AssetSite.Items(0).Text = " "
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        ' The assignee is saved before the list is cleared, so it can be put back at the top
        ' later.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            strCurrent = AssignedTo.SelectedItem.Text
        End If
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "
        ' A blank company selects rows with no company. Otherwise quotes are doubled, so O'Neil
        ' gives CompanyName = 'O''Neil'. For example, a blank company with unit East gives
        ' "(CompanyID = 0 or CompanyID is Null) and BusinessUnitName = 'East'".
        If Trim(Me.Company.SelectedItem.Text) = "" Then
            strWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            strWhere = " CompanyName = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'"
        End If
        If Not Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
            strWhere = strWhere & " and BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' lIndex rises only for added rows. The first row is added when Count is 1, and lIndex
        ' becomes 1, matching its index.
        lIndex = 0
        oBiz = CreateObject("EasyAccess.biz")
        With oBiz
            oRst = .EAGet("Site", "SiteName", strWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If Not oRst.EOF Then
            oRst.MoveFirst()
            Do While Not oRst.EOF
                If Not IsDBNull(oRst.Fields("SiteName").Value) Then
                    lIndex = lIndex + 1
                    AssetSite.Items.Add(oRst.Fields("SiteName").Value)
                    AssetSite.Items(CType(lIndex, Integer)).Text = oRst.Fields("SiteName").Value
                End If
                oRst.MoveNext()
            Loop
        End If
        oRst.Close()
        oBiz = Nothing
        lIndex = 0
        oBiz = CreateObject("EasyAccess.biz")
        With oBiz
            ' The same strWhere is reused, so organizations and departments are filtered by
            ' company and business unit, not by the site.
            oRst = .EAGet("Organization", "OrganizationID, OrganizationName", strWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If Not oRst.EOF Then
            oRst.MoveFirst()
            Do While Not oRst.EOF
                If Not IsDBNull(oRst.Fields("OrganizationName").Value) Then
                    lIndex = lIndex + 1
                    Organization.Items.Add(oRst.Fields("OrganizationName").Value)
                    Organization.Items(CType(lIndex, Integer)).Text = oRst.Fields("OrganizationName").Value
                    ' Organizations and departments carry their ID as the value, while sites keep
                    ' the name as both text and value.
                    Organization.Items(CType(lIndex, Integer)).Value = oRst.Fields("OrganizationID").Value
                End If
                oRst.MoveNext()
            Loop
        End If
        oRst.Close()
        oBiz = Nothing
        lIndex = 0
        oBiz = CreateObject("EasyAccess.biz")
        With oBiz
            oRst = .EAGet("Department", "DepartmentID, DepartmentName", strWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If Not oRst.EOF Then
            oRst.MoveFirst()
            Do While Not oRst.EOF
                If Not IsDBNull(oRst.Fields("DepartmentName").Value) Then
                    lIndex = lIndex + 1
                    Department.Items.Add(oRst.Fields("DepartmentName").Value)
                    Department.Items(CType(lIndex, Integer)).Text = oRst.Fields("DepartmentName").Value
                    Department.Items(CType(lIndex, Integer)).Value = oRst.Fields("DepartmentID").Value
                End If
                oRst.MoveNext()
            Loop
        End If
        oRst.Close()
        oBiz = Nothing
        If Not IsNothing(Me.Company.SelectedItem) Then
            ' strCurrent is overwritten only when a non-blank item is selected. Otherwise the
            ' value saved before the clear is kept.
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Not Trim(AssignedTo.SelectedItem.Text) = "" Then
                    strCurrent = AssignedTo.SelectedItem.Text
                End If
            End If
            ' The list is ordered as the current assignee (if any), then a blank entry, then the
            ' company's contacts.
            AssignedTo.Items.Clear()
            If Not Trim(strCurrent) = "" Then
                AssignedTo.Items.Add(strCurrent)
            End If
            AssignedTo.Items.Add("")
            oBiz = CreateObject("EasyAccess.biz")
            With oBiz
                oRst = .EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            ' MoveFirst is guarded because ADO raises an error when it is called on an empty
            ' recordset.
            If Not oRst.EOF Then
                oRst.MoveFirst()
            End If
            Do While Not oRst.EOF
                If Not IsDBNull(oRst.Fields("ContactID").Value) Then
                    ' Rows come sorted by ContactID, so repeats are adjacent, and comparing with
                    ' the previous ID drops them. The current assignee is also skipped, so it
                    ' appears only once.
                    If Not strContact = oRst.Fields("ContactID").Value AndAlso CType(oRst.Fields("ContactID").Value, String) <> strCurrent Then
                        AssignedTo.Items.Add(oRst.Fields("ContactID").Value)
                    End If
                    strContact = oRst.Fields("ContactID").Value
                End If
                oRst.MoveNext()
            Loop
            oRst.Close()
            oBiz = Nothing
        End If
        ' Focus moves to the site list, which is the next level down.
        SetFocus(Me.AssetSite)
' This is the error target when tracing is off, and the end of the normal path.
ProcError:
        Exit Sub
    End Sub
End Class
