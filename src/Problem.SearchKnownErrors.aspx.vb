' Builds a filter over the Tier1 to Tier4 columns from the non-blank Product, Version, Platform
' and Database selections, joined with And. Pending edits are saved first, the filter is passed
' through session state, and the browser is sent to KnownErrorSearch.aspx.
Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Math
Imports Components
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class Problem
    Inherits System.Web.UI.Page


    Protected Sub SearchKnownErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchKnownErrors.Click
        Dim Srch As String
        ' Errors are caught only when the Tracing session value is "False"; otherwise they
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        If Not IsNothing(Product.SelectedItem) AndAlso Trim(Product.SelectedItem.Text) <> "" Then
            ' Doubling single quotes keeps each selection inside its quoted literal.
            Srch = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
        End If
        If Not IsNothing(Version.SelectedItem) AndAlso Trim(Version.SelectedItem.Text) <> "" Then
            ' Len of an unset string is 0, so only the first clause omits And; Product X with
            ' Database Y gives "Tier1 = 'X' And Tier4 = 'Y'".
            If Len(Srch) < 1 Then
                Srch = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                Srch = Srch & " And Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If


        End If
        If Not IsNothing(Platform.SelectedItem) AndAlso Trim(Platform.SelectedItem.Text) <> "" Then

            If Len(Srch) < 1 Then
                Srch = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                Srch = Srch & " And Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If

        End If
        If Not IsNothing(Database.SelectedItem) AndAlso Trim(Database.SelectedItem.Text) <> "" Then

            If Len(Srch) < 1 Then
                Srch = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                Srch = Srch & " And Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If

        End If

        Session.Remove("gbl_KnownErrorSearchCriteriaString")
        ' With no selections, Srch stays Nothing and that is stored.
        Session.Add("gbl_KnownErrorSearchCriteriaString", Srch)

        Response.Redirect("KnownErrorSearch.aspx")
ErrorHandler:
        ' Redirect's ThreadAbortException is excluded; quotes are doubled and line breaks
        ' flattened so the description fits one VBScript string.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
