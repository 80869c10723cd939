' Fills the SLA drop-down from a business-object lookup when a module is picked, and wraps
' bizClass calls that clear dirty data for changes, tasks, incidents, problems and known errors.
' Each routine jumps to an empty label on error only when the session's Tracing value is "False",
' so otherwise errors reach the caller.
Imports System
Imports Microsoft.VisualBasic

Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page

    Private Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EAModule.SelectedIndexChanged
        ' An error here ends the sub silently, which can leave the SLA list partly filled if it
        ' happens mid-loop.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim rs As ADODB.Recordset
        Dim strADWField As Object

        ' A blank or whitespace-only selection leaves the existing SLA items untouched.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            strADWField = EAModule.SelectedItem.Text
            SLA.Items.Clear()
            ' The single-space item keeps an empty choice at the top of the list.
            SLA.Items.Add(" ")
            Dim obj As Object
            obj = CreateObject("EasyAccess.biz")

            ' Rows are filtered by the session's login type, login ID and session ID.
            rs = obj.getSLAShortList(strADWField, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty recordset skips the loop, leaving only the blank item.
            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF
                Me.SLA.Items.Add(rs.Fields("SLAName").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            obj = Nothing
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each Clear wrapper builds a fresh bizClass per call and returns no result, so callers cannot
    ''' tell whether clearing succeeded.
    ''' </summary>
    Public Sub ClearChangeDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objBiz As New bizClass
        objBiz.ClearChangeDirtyData()
        objBiz = Nothing
ErrorHandler:
    End Sub

    Public Sub ClearTaskDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objBiz As New bizClass
        objBiz.ClearTaskDirtyData()
        objBiz = Nothing
ErrorHandler:
    End Sub

    Public Sub ClearIncidentDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objBiz As New bizClass
        objBiz.ClearIncidentDirtyData()
        objBiz = Nothing
ErrorHandler:
    End Sub

    Public Sub ClearProblemDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objBiz As New bizClass
        objBiz.ClearProblemDirtyData()
        objBiz = Nothing
ErrorHandler:
    End Sub

    Public Sub ClearKnownErrorDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim objBiz As New bizClass
        objBiz.ClearKnownErrorDirtyData()
        objBiz = Nothing
ErrorHandler:
    End Sub

End Class
