' Fills and resets the data-entry form for a software license page, using the late-bound
' "EasyAccess.biz" object to read lookup rows as ADODB recordsets. Picking an asset reloads the
' component dropdown with that asset's components. Clear_info blanks every field, reloads the
' license types, clears the page's paging, highlight and record-lock session keys, and sets the
' button captions by language.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class SoftwareLicense
    Inherits System.Web.UI.Page

    Private Sub Asset_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Asset.SelectedIndexChanged
        ' The error trap is active only when the session's Tracing value is "False". An error then
        ' jumps to the label below, which closes the recordset if it is still open.
        If Session.Item("Tracing") = "False" Then On Error GoTo TurnErrorTrapOn
        Dim objBiz As Object
        Dim objRecordSet As ADODB.Recordset
        '***** 2.2.41 *****
        Dim I As Integer

        objBiz = CreateObject("EasyAccess.biz")
        ' Val turns the selected value into a number, so a blank or non-numeric value is sent as 0
        ' inside the subquery.
        objRecordSet = objBiz.EAGet("Component", "Component, ComponentID", "ComponentAssetID IN (Select Asset From Asset Where AssetID = " & Val(Asset.SelectedItem.Value) & ")", 99999, "ComponentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        '***** 2.2.41 *****
        I = 1
        Component.Items.Clear()
        Component.Items.Add(" ")
        If objRecordSet.EOF = False Then
            objRecordSet.MoveFirst()
            Do Until objRecordSet.EOF
                If Not IsDBNull(objRecordSet.Fields("Component").Value) Then
                    Component.Items.Add(objRecordSet.Fields("ComponentID").Value)
                    Component.Items(I).Value = objRecordSet.Fields("ComponentID").Value
                    Component.Items(I).Text = objRecordSet.Fields("Component").Value
                    I = I + 1
                End If
                objRecordSet.MoveNext()
            Loop
        End If
        ' Normal flow also falls through the label. The state check there stops a second Close.
        objRecordSet.Close()
        objBiz = Nothing

TurnErrorTrapOn:
        If Not objRecordSet Is Nothing AndAlso (objRecordSet.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then objRecordSet.Close()
    End Sub
    Public Sub Clear_info()
        If Session.Item("Tracing") = "False" Then On Error GoTo TurnErrorTrapOn
        Dim objBiz As Object
        Dim objRecordSet As ADODB.Recordset
        '***** 2.2.41 *****
        Dim I As Integer
        LicenseName.Text = ""
        objBiz = CreateObject("EasyAccess.biz")
        ' Only types tagged for the SoftwareLicense module are listed, sorted by name.
        objRecordSet = objBiz.EAget("Type", "Type", "EAModule = 'SoftwareLicense'", 99999, "Type Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        '***** 2.2.41 *****
        I = 1
        LicenseType.Items.Clear()
        LicenseType.Items.Add(" ")
        If objRecordSet.EOF = False Then
            objRecordSet.MoveFirst()
            Do While Not objRecordSet.EOF
                If Not IsDBNull(objRecordSet.Fields("Type").Value) Then
                    LicenseType.Items.Add(objRecordSet.Fields("Type").Value)
                    LicenseType.Items(I).Text = objRecordSet.Fields("Type").Value
                    I = I + 1
                End If
                objRecordSet.MoveNext()
            Loop
        End If
        objRecordSet.Close()
        objBiz = Nothing

        LicenseKey.Text = ""
        Quantity.Text = ""
        Description.Text = ""
        Cost.Text = ""
        SoftwareID.Text = ""
        DBID.Text = ""
        ' SelectedIndex = 0 needs at least one item, so an empty list gets a blank one first.
        ' Setting the selected item's Text then blanks that first item.
        If Asset.Items.Count = 0 Then Asset.Items.Add("")
        Asset.SelectedIndex = 0
        Asset.SelectedItem.Text = ""
        If Component.Items.Count = 0 Then Component.Items.Add("")
        Component.SelectedIndex = 0
        Component.SelectedItem.Text = ""

        PurchaseDate.Text = ""
        ReceiveDate.Text = ""
        InstallDate.Text = ""
        ExpiryDate.Text = ""
        UpgradeDate.Text = ""
        AuditDate.Text = ""
        LastUpdate.Text = ""
        ' The captions are read from Application entries keyed by the session language plus "
        ' Save" or " Delete".
        SaveLicense.Text = Application.Item(Session.Item("Language") & " Save")
        RemoveComponent.Text = Application.Item(Session.Item("Language") & " Delete")
        RemoveComponent.Enabled = False
        YesClick.Enabled = False
        NoClick.Enabled = False
        ' Removing these keys resets the grid's paging, its highlighted row and the held record
        ' lock.
        Session.Remove("SoftwareLicensesPageIndex")
        Session.Remove("HighlightedSoftwareLicenseID")
        Session.Remove("RecordlockIndividualLicenseID")
TurnErrorTrapOn:

    End Sub
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' The help page opens in place of this page.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
