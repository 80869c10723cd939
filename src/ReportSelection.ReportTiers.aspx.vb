' Fills four cascading report drop-downs, where each tier's selection reloads the lists below it
' from a late-bound EasyAccess.biz object. Choosing in ReportTier1 lists versions into
' ReportTier2, ReportTier2 lists platforms into ReportTier3, and ReportTier3 lists databases into
' ReportTier4. Each call also passes the EAModule text, the session's LoginType and LoginID, and
' the session ID. Every handler first redirects to the login page when LoggedIn is missing from
' the session. When the session's Tracing value equals "False", a runtime error jumps to the
' handler's end label and leaves the lists as they were at that point, while Button3 moves on to
' ReportViewer.aspx.
Imports System.Web.UI.WebControls
Imports System.Collections.Generic

Partial Public Class ReportSelection
    Inherits System.Web.UI.Page

    Private Sub ReportTier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportTier1.SelectedIndexChanged
        ' Error trapping is set only when Tracing is "False"; any other value lets runtime errors
        ' surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Check to see if we have a valid session
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Report As Object
        Dim recSet As New ADODB.Recordset
        Dim reportCodeSnippet(4) As Object
        ' A single space is the blank placeholder value; selecting it clears the lower tiers
        ' without querying for versions.
        Dim Industry As String = ReportTier1.SelectedItem.Value

        ' Clear the below levels
        ReportTier2.Items.Clear()       ' Clear them 
        ' Each cleared tier gets the space placeholder back so it still has a selectable blank
        ' first item.
        ReportTier2.Items.Add(" ")
        ReportTier3.Items.Clear()       ' Clear them 
        ReportTier3.Items.Add(" ")
        ReportTier4.Items.Clear()       ' Clear them 
        ReportTier4.Items.Add(" ")

        ' Original Version List 
        If Industry <> " " Then
            Report = CreateObject("EasyAccess.biz")
            recSet = Report.getVersionList(EAModule.SelectedItem.Text, Industry, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Rows are read forward from the first record, adding each Version value to tier 2 in
            ' recordset order.
            If Not (recSet.EOF) Then
                recSet.MoveFirst()
            End If
            While Not recSet.EOF
                ReportTier2.Items.Add(recSet.Fields("Version").Value)
                recSet.MoveNext()
            End While
            recSet.Close()
            Report = Nothing
        End If
L0:
    End Sub

    Private Sub ReportTier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportTier2.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Report As Object
        Dim reportCodeSnippet(4) As Object
        Dim recSet As New ADODB.Recordset

        ' A tier holding only the space placeholder leaves its slot Nothing, slots 2 and 3 are
        ' fixed to a space, and slot 4 is never set.
        If (ReportTier1.SelectedItem.Value <> " ") Then
            reportCodeSnippet(0) = ReportTier1.SelectedItem.Value
        End If
        If (ReportTier2.SelectedItem.Value <> " ") Then
            reportCodeSnippet(1) = ReportTier2.SelectedItem.Value
        End If
        reportCodeSnippet(2) = " "
        reportCodeSnippet(3) = " "
        ' Platform List
        Report = CreateObject("EasyAccess.biz")
        recSet = Report.getPlatformList(EAModule.SelectedItem.Text, reportCodeSnippet, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' An empty platform list resets tiers 3 and 4 to their blank items and returns early.
        If recSet.EOF Then
            ReportTier3.Items.Clear()
            ReportTier3.Items.Add("")
            ReportTier3.Items.Add(" ")
            ReportTier4.Items.Clear()
            ReportTier4.Items.Add("")
            ReportTier4.Items.Add(" ")
            recSet.Close()
            Report = Nothing
            Exit Sub
        End If

        ' Tiers 3 and 4 restart with an empty item and a space item before platforms are appended,
        ' so entries from the previous tier-2 selection do not linger.
        ReportTier3.Items.Clear()
        ReportTier3.Items.Add("")
        ReportTier3.Items.Add(" ")
        ReportTier4.Items.Clear()
        ReportTier4.Items.Add("")
        ReportTier4.Items.Add(" ")
        If Not recSet.EOF Then
            recSet.MoveFirst()
        End If
        While Not recSet.EOF
            ReportTier3.Items.Add(recSet.Fields("Platform").Value)
            recSet.MoveNext()
        End While
        recSet.Close()
        Report = Nothing
L0:
    End Sub

    Private Sub ReportTier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportTier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Report As Object
        Dim reportCodeSnippet(4) As Object
        Dim recSet As New ADODB.Recordset

        ' Unlike the tier-2 handler, all three tier values are passed as they stand, even a space
        ' placeholder, and slot 3 is an empty string.
        reportCodeSnippet(0) = ReportTier1.SelectedItem.Value
        reportCodeSnippet(1) = ReportTier2.SelectedItem.Value
        reportCodeSnippet(2) = ReportTier3.SelectedItem.Value
        reportCodeSnippet(3) = ""

        ' DB List
        Report = CreateObject("EasyAccess.biz")
        recSet = Report.getDatabaseList(EAModule.SelectedItem.Text, reportCodeSnippet, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' An empty database list resets tier 4 to its blank items and returns early.
        If recSet.EOF Then
            ReportTier4.Items.Clear()
            ReportTier4.Items.Add("")
            ReportTier4.Items.Add(" ")
            recSet.Close()
            Report = Nothing
            Exit Sub
        End If

        ReportTier4.Items.Clear()
        ReportTier4.Items.Add("")
        ReportTier4.Items.Add(" ")
        If Not recSet.EOF Then
            recSet.MoveFirst()
        End If
        While Not recSet.EOF
            ' Each DB field value becomes a tier-4 item after the two blank entries.
            ReportTier4.Items.Add(recSet.Fields("DB").Value)
            recSet.MoveNext()
        End While
        recSet.Close()
        Report = Nothing
L0:
    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' No tier selections are added to the URL here.
        Response.Redirect("ReportViewer.aspx")
    End Sub

End Class
