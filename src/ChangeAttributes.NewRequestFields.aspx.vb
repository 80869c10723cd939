' Handles the buttons on the change attributes page. The add button copies the attribute rows of a
' predefined request, whose ID is in session, into the change held in
' Session("RecordLockChangeID"). It first saves a separator row, then saves one copy per source
' row, and runs a notification check after every save. BindData then redraws the page. The other
' two buttons redirect to another page, and the approvals button first calls SaveDirtyData.
Imports System.Web.UI.WebControls
Imports System.Web.UI


Partial Class ChangeAttributes
    Inherits System.Web.UI.Page

    'Note: if single quote ('), in the string, replace with two single quotes('')

    Private Sub AddNewSetOfRequestFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewSetOfRequestFields.Click
        ' When Session("Tracing") is exactly "False", any runtime error jumps to ErrorHandler and
        ' the sub ends quietly, so a failure can leave only some rows saved. Any other value,
        ' including a missing key, lets errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Without a numeric predefined request ID, nothing is copied and the page is not rebound.
        If Not IsNothing(Session("PreDefinedServiceRequestID")) AndAlso IsNumeric(Session("PreDefinedServiceRequestID")) Then
            Dim daRowDataCopySource As DataRow
            Dim dvData As DataSet
            ' CreateObject gives a late-bound object, so EAGet, EASave and
            ' CheckNotificationCriteria are resolved only at run time.
            Dim objBizDA As Object = CreateObject("BizClass.NET", "")
            ' Each filled slot holds one "Column = value" fragment passed to EASave. Only slots 0
            ' to 4, 6 and 8 are assigned here.
            Dim sControlArray(255) As Object
            Dim sDateTimeStamp As String
            Dim sSourceAttributeID As String
            Dim sLoginID As String
            Dim lSaveRtn As Long
            Dim lSourceAttributeID As Long
            Dim lNotifyRtn As Object

            ' The source rows are read once, before any save, and the loop below walks this result
            ' set in ascending Attribute order.
            dvData = objBizDA.EAGet("Attribute", _
                "*", _
                "EAModule = 'Change' and EAModuleID = " & Session("PreDefinedServiceRequestID"), _
                9999, _
                "Attribute Asc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

            ' The separator row is saved before the copies, so it marks where the new set starts
            ' in the target change.
            sControlArray(0) = "Attribute = '*********  Next Set of Request Fields *********'"
            sControlArray(1) = "AttributeValue = 'Please provide comment here...'"
            sControlArray(2) = "EAModule = 'Change'"
            ' Rows are written to the locked change, not to the predefined request they are read
            ' from.
            sControlArray(3) = "EAModuleID = " & Session("RecordLockChangeID")

            sControlArray(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

            If Not Trim(Date.Now()).Length = 0 And IsDate(Date.Now()) Then
                sDateTimeStamp = ""
                Dim dtNow As Date = Date.Now()
                ' The parts are not zero-padded, so 9:05:02 on day 7 of month 3 becomes "-3-7
                ' 9:5:2" after the year.
                sDateTimeStamp = Year(dtNow) & "-" & Month(dtNow) & "-" & _
                    Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & _
                    Hour(dtNow) & ":" & Minute(dtNow) & ":" & _
                    Second(dtNow)

                sControlArray(6) = "LastModifiedDate = '" & Trim(sDateTimeStamp) & "'"
            Else
                sControlArray(6) = "LastModifiedDate = NULL"
            End If


            ' If LoginID is blank, slot 8 stays unassigned for this first save.
            If Trim(Session("LoginID")).Length <> 0 Then
                sControlArray(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            sSourceAttributeID = "AttributeID = " & Session("RecordLockChangeAttributeID")
            sLoginID = Replace(Session("LoginID"), "'", "''")
            lSourceAttributeID = Session("RecordLockChangeAttributeID")

            objBizDA = CreateObject("BizClass.NET", "")
            ' The array built above is passed whole, so every filled slot becomes part of this
            ' saved row.
            lSaveRtn = objBizDA.EASave("Attribute", _
                                        "AttributeID", _
                                        sControlArray, _
                                        Session("LoginType"), _
                                        Session("LoginID"), _
                                        Session.SessionID)

            objBizDA = Nothing
            objBizDA = CreateObject("BizClass.NET", "")
            ' The check receives the attribute ID stored in session, not an ID taken from the row
            ' just saved.
            lNotifyRtn = objBizDA.CheckNotificationCriteria( _
                    Session("RecordLockChangeAttributeID"), _
                    Replace(Session("LoginID"), "'", "''"), _
                    "Attribute", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)

            objBizDA = Nothing

            ' The same array is overwritten for each row. Attribute is copied as stored, while
            ' AttributeValue is trimmed before its quotes are doubled.
            For Each daRowDataCopySource In dvData.Tables(0).Rows
                sControlArray(0) = "Attribute = '" & Replace(daRowDataCopySource.Item("Attribute").ToString(), "'", "''") & "'"
                sControlArray(1) = "AttributeValue = '" & Replace(Trim(daRowDataCopySource.Item("AttributeValue").ToString()), "'", "''") & "'"

                sControlArray(2) = "EAModule = 'Change'"
                sControlArray(3) = "EAModuleID = " & Session("RecordLockChangeID")
                sControlArray(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

                ' The timestamp is rebuilt per row, so each copy carries its own save time.
                If Not Trim(Date.Now()).Length = 0 And IsDate(Date.Now()) Then
                    sDateTimeStamp = ""
                    Dim dtNow As Date = Date.Now()
                    sDateTimeStamp = Year(dtNow) & "-" & Month(dtNow) & "-" & _
                        Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & _
                        Hour(dtNow) & ":" & Minute(dtNow) & ":" & _
                        Second(dtNow)

                    sControlArray(6) = "LastModifiedDate = '" & Trim(sDateTimeStamp) & "'"
                Else
                    sControlArray(6) = "LastModifiedDate = NULL"
                End If

                ' When LoginID is blank, slot 8 keeps whatever it held from the previous save,
                ' because the array is reused.
                If Trim(Session("LoginID")).Length <> 0 Then
                    sControlArray(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If

                sSourceAttributeID = "AttributeID = " & Session("RecordLockChangeAttributeID")
                sLoginID = Replace(Session("LoginID"), "'", "''")
                lSourceAttributeID = Session("RecordLockChangeAttributeID")

                ' A new business object is created for each save and each notification check, and
                ' is released after each call.
                objBizDA = CreateObject("BizClass.NET", "")
                lSaveRtn = objBizDA.EASave("Attribute", _
                                            "AttributeID", _
                                            sControlArray, _
                                            Session("LoginType"), _
                                            Session("LoginID"), _
                                            Session.SessionID)

                objBizDA = Nothing

                objBizDA = CreateObject("BizClass.NET", "")
                lNotifyRtn = objBizDA.CheckNotificationCriteria( _
                        Session("RecordLockChangeAttributeID"), _
                        Replace(Session("LoginID"), "'", "''"), _
                        "Attribute", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

                objBizDA = Nothing
            Next

            dvData.Dispose()
            objBizDA = Nothing

            ' Rebinding shows the separator and the copied rows on the page.
            BindData()


        End If

' Normal flow also reaches this label, and with nothing after it the sub simply returns.
ErrorHandler:

    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        ' Pending edits are saved first, because the redirect leaves this page.
        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub


End Class
