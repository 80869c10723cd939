' Code-behind handlers that drive four cascading drop-down lists on the asset schedule page from
' the Categorizations table. Choosing a product in Tier1 fills Tier2 with versions, choosing a
' version fills Tier3 with platforms, and choosing a platform fills Tier4 with DB values; each
' step empties the lists below it. Every lookup goes through a late-bound EasyAccess.biz object,
' passing the session's LoginType, LoginID and SessionID. Rows are limited to the Asset module or
' a blank module, and the Session keys Tracing and LoggedIn decide error handling and the timeout
' redirect.
Option Explicit On


Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Security
Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Removing the key before adding it leaves StartNewSchedule holding "True" whatever it held
    ''' before; Clear_Info is then called.
    ''' </summary>
    Private Sub CreateNewSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSchedule.Click
        Session.Remove("StartNewSchedule")
        Session.Add("StartNewSchedule", "True")
        Clear_Info()

    End Sub
    Private Sub Tier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier1.SelectedIndexChanged
        ' Errors jump to Err_Handler only when tracing is off. The handler closes the recordset,
        ' returns and leaves the lists as they are. With tracing on, errors are raised as usual.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        'Redirect if session has timed out
        If Session("LoggedIn") Is Nothing Then
            ' The timeout check comes before any list is cleared, so an expired session sends the
            ' user to the login page with SessionTimeout=True.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objList As New ADODB.Recordset
        Dim Platform
        Dim objDBCall As Object


        ' The object is created from its ProgID and held as Object, so EASelect and its arguments
        ' are resolved only at run time.
        objDBCall = CreateObject("EasyAccess.biz")

        ' VB's And does not short-circuit, so both tests run. The company-aware query takes rows
        ' for the product whose Company matches the chosen company or is blank, plus rows whose
        ' Company is a group the logged-in agent belongs to, found through GroupMembers and
        ' Groups.
        If Not IsNothing(Tier1.SelectedItem.Text) And Not Trim(Tier1.SelectedItem.Value).Length = 0 Then
            ' Doubling single quotes keeps text inside the SQL literal, e.g. O'Brien becomes
            ' 'O''Brien'. Because AND binds tighter than OR, the group branch stands alone and is
            ' not held to the EAModule test.
            objList = objDBCall.EASelect("Select Distinct Version FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' And (Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') " & " or ( Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))" & " ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' With no usable Tier1 value, only rows with a blank or NULL Company and rows for the
            ' agent's groups are matched.
            objList = objDBCall.EASelect("Select Distinct Version FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' And (Company is NULL or Company = '') " & " or ( Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))" & " ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        Platform = Tier1.SelectedItem.Text
        ' All three lower lists are emptied and given a blank first entry, so a new product never
        ' leaves versions, platforms or DB values from the old one showing.
        Tier2.Items.Clear()
        Tier3.Items.Clear()
        Tier4.Items.Clear()


        Tier2.Items.Add("")
        Tier3.Items.Add("")
        Tier4.Items.Add("")
        If Not objList.EOF Then  'valid ADO 2.6 for disconnected ADO Recordsets
            Do While Not objList.EOF()
                ' Each list item uses the Version for both its text and its value, so later
                ' handlers can read either.
                Tier2.Items.Add(New ListItem(objList.Fields("Version").Value, objList.Fields("Version").Value))
                objList.MoveNext()
            Loop

        End If
        ' Closing the recordset and dropping the object reference ends this lookup before normal
        ' exit.
        objList.Close()

        objDBCall = Nothing

Err_Handler_Exit:
        Exit Sub
Err_Handler:
        ' State 0 means the recordset is closed, so it is closed here only if the error came while
        ' it was still open.
        If Not objList Is Nothing AndAlso objList.State <> 0 Then objList.Close()
        objDBCall = Nothing
    End Sub

    ''' <summary>
    ''' A chosen version fills Tier3 with the platforms for the Tier1 product and that version. A
    ''' blank version resets Tier2 and fills Tier3 with every platform for the product.
    ''' </summary>
    Private Sub Tier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        'Redirect if session has timed out
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objList As New ADODB.Recordset
        Dim Platform
        Dim Version
        Dim objDBCall As Object

        If Not IsNothing(Tier2.SelectedItem.Text) And Not Trim(Tier2.SelectedItem.Value).Length = 0 Then
            Version = Tier2.SelectedItem.Text
            ' Platform here holds the Tier1 product text, which goes into the Product filter
            ' below.
            Platform = Tier1.SelectedItem.Text
            Tier3.Items.Clear()
            Tier4.Items.Clear()
            Tier3.Items.Add(" ")
            Tier4.Items.Add(" ")
            objDBCall = CreateObject("EasyAccess.biz")

            ' Both branches send the same filter apart from spacing, so the Company selection does
            ' not change this query.
            If Not IsNothing(Company.SelectedItem) Then
                objList = objDBCall.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Platform), "'", "''") & "' AND Version = '" & Replace(Trim(Version), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                objList = objDBCall.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Platform), "'", "''") & "'AND  Version = '" & Replace(Trim(Version), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Not objList.EOF Then  'valid ADO 2.6 for disconnected ADO Recordsets
                Do While Not objList.EOF()
                    Tier3.Items.Add(New ListItem(objList.Fields("Platform").Value, objList.Fields("Platform").Value))
                    objList.MoveNext()
                Loop


            End If
            objList.Close()
            objDBCall = Nothing


        Else

            ' Tier2 shrinks to one blank entry, so the versions must be reloaded by changing Tier1
            ' again.
            Tier2.Items.Clear()

            Tier2.Items.Add("")
            objDBCall = CreateObject("EasyAccess.biz")
            If Not IsNothing(Company.SelectedItem) Then
                ' EAGet takes the table, column, filter, a row argument and a sort order; the
                ' filter repeats the company and group rules used for Tier1.
                objList = objDBCall.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                objList = objDBCall.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Not objList.EOF Then  'valid ADO 2.6 for disconnected ADO Recordsets
                Do While Not objList.EOF()
                    Tier3.Items.Add(New ListItem(objList.Fields("Platform").Value, objList.Fields("Platform").Value))
                    objList.MoveNext()
                Loop


            End If
            objList.Close()
            objDBCall = Nothing

            ' Tier4 is left with no entries at all, unlike the blank entry added in the other
            ' branch.
            Tier4.Items.Clear()


        End If

Err_Handler_Exit:
        Exit Sub
' With tracing off, an error ends the sub and leaves the lists as far as they were filled.
Err_Handler:

    End Sub
    ''' <summary>
    ''' A chosen platform fills Tier4 with DB values. A blank platform rebuilds Tier3 from the Tier2
    ''' version and empties Tier4.
    ''' </summary>
    Private Sub Tier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        'Redirect if session has timed out
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objList As New ADODB.Recordset
        Dim Platform
        Dim objDBCall As Object

        If Not IsNothing(Tier3.SelectedItem.Text) And Not Trim(Tier3.SelectedItem.Value).Length = 0 Then
            Platform = Tier3.SelectedItem.Text
            Tier4.Items.Clear()

            Tier4.Items.Add(" ")
            objDBCall = CreateObject("EasyAccess.biz")
            ' DB values are filtered by Platform alone, so the same platform under another product
            ' or version adds its DB values too.
            objList = objDBCall.EASelect("Select Distinct DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(Platform), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objList.EOF Then  'valid ADO 2.6 for disconnected ADO Recordsets
                Do While Not objList.EOF()
                    Tier4.Items.Add(New ListItem(objList.Fields("DB").Value, objList.Fields("DB").Value))
                    objList.MoveNext()
                Loop
            End If
            objList.Close()
            objDBCall = Nothing
        Else
            Tier3.Items.Clear()
            Tier3.Items.Add("")
            objDBCall = CreateObject("EasyAccess.biz")

            ' The rebuild filters only by the Tier2 version text, with no product or company
            ' filter, so platforms from every product carrying that version appear.
            objList = objDBCall.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not objList.EOF Then  'valid ADO 2.6 for disconnected ADO Recordsets
                Do While Not objList.EOF()
                    Tier3.Items.Add(New ListItem(objList.Fields("Platform").Value, objList.Fields("Platform").Value))
                    objList.MoveNext()
                Loop

            End If
            objList.Close()
            objDBCall = Nothing
            ' Tier4 is emptied after Tier3 is rebuilt, because no platform is chosen yet.
            Tier4.Items.Clear()
        End If

Err_Handler_Exit:
        Exit Sub
Err_Handler:
    End Sub
End Class
