Imports System.Data.SqlClient
Imports System.Web
Partial Class AssetAttributes
    Inherits System.Web.UI.Page

#Region " event Handlers "

    ''' <summary>
    ''' Checks the input, then inserts a new Attribute row when DBID is blank or updates the row
    ''' DBID names, stores the saved ID as the locked attribute and redirects so Page_Load refills
    ''' the edit fields from that row.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click
        ' With tracing "False", any failure jumps to the handler at the end and is shown as a
        ' message box script; with any other value errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo SaveAttribute_Click_Error

        ' A name must come from either the predefined list or the new-attribute box, and a value
        ' likewise; only the text boxes are written below, so the list selections count just for
        ' this check.
        If Trim(AttributesList.SelectedItem.Text) = "" And Trim(Attribute.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(ValuesList.SelectedItem.Text) = "" And Trim(AttributeValue.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please specify an Attribute Value.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        Dim bizObject As Object
        Dim RequestID As Long
        ' Each slot holds one "Column = value" clause; slots 0 to 4 are always set, 5 and 6 only
        ' on insert, and 7 and 8 only on insert with a non-blank login ID.
        Dim Fields(255) As Object
        Dim TransactionLogFields As String
        Dim rstParameterCheck As New ADODB.Recordset
        Dim varCount As Object
        Dim LastModifiedByLogin As String
        Dim NewRequestID As Long
        Dim blnCreateVariance As Boolean

        If Trim(Attribute.Text).Length = 0 Then
            Fields(0) = "Attribute = ''"
        Else
            ' Trimming and doubling apostrophes keeps the text inside the quoted literal, so "
            ' O'Neil " becomes 'O''Neil'.
            Fields(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        End If

        If Trim(AttributeValue.Text).Length = 0 Then
            Fields(1) = "AttributeValue = ''"
        Else
            Fields(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        End If

        Fields(2) = "EAModule = 'Asset'"
        ' The owning asset is the locked asset ID from session, placed unquoted as a number.
        Fields(3) = "EAModuleID = " & Session("RecordlockAssetID")
        Fields(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

        ' A blank DBID means the row does not exist yet, so this branch inserts.
        If DBID.Text = "" Then
            'Check to see if the Attribute already exists for this Asset
            bizObject = CreateObject("EasyAccess.biz")

            ' Any existing row with the same trimmed name on the same asset blocks the insert;
            ' only the name is compared, not the value.
            rstParameterCheck = bizObject.EAGet("Attribute", "*", _
              "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "' and EAModule = 'Asset' and EAModuleID = " & Session("RecordlockAssetID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            varCount = rstParameterCheck.RecordCount

            If varCount > 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Attribute already exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                rstParameterCheck.Close()
                bizObject = Nothing
                Exit Sub
            Else
                rstParameterCheck.Close()
                bizObject = Nothing
            End If

            If DBID.Text = "" Then
                If Trim(CStr(Date.Now)).Length <> 0 And IsDate(Date.Now) Then
                    Dim SQLStatementDate As String = ""
                    Dim dtNow As Date = Date.Now
                    ' Parts are joined without zero padding, so month 3, day 5 at 09:07:03 gives
                    ' "-3-5 9:7:3" after the year.
                    SQLStatementDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    Fields(5) = "CreateDate = '" & Trim(CStr(SQLStatementDate)) & "'"
                Else
                    Fields(5) = "CreateDate = NULL"
                End If
            End If

            If Trim(CStr(Date.Now)).Length <> 0 And IsDate(Date.Now) Then
                Dim SQLStatementDate As String = ""
                Dim dtNow As Date = Date.Now
                SQLStatementDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                Fields(6) = "LastModifiedDate = '" & Trim(CStr(SQLStatementDate)) & "'"
            Else
                Fields(6) = "LastModifiedDate = NULL"
            End If

            If DBID.Text = "" Then
                If Trim(Session("LoginID")).Length <> 0 Then
                    Dim Index As Object
                    Index = Trim(Session("LoginID"))
                    Fields(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
            End If

            If Trim(Session("LoginID")).Length <> 0 Then Fields(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"

            bizObject = CreateObject("EasyAccess.biz")
            ' EASave returns the new row's ID, which is put in DBID so later saves take the update
            ' branch.
            RequestID = bizObject.EASave("Attribute", "AttributeID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

            Me.DBID.Text = RequestID

            LastModifiedByLogin = Session("LoginID")
            bizObject = CreateObject("EasyAccess.biz")
            ' Notification criteria are checked only after an insert, using the new ID and the
            ' saving login.
            blnCreateVariance = bizObject.CheckNotificationCriteria(Me.DBID.Text(), LastModifiedByLogin, "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        Else
            ' DBID must hold a number here, or CLng fails and the handler shows the error. Slots 5
            ' to 8 stay unset on this path.
            NewRequestID = CLng(Me.DBID.Text)
            TransactionLogFields = "AttributeID = " & CStr(NewRequestID)
            LastModifiedByLogin = Session("LoginID")

            bizObject = CreateObject("EasyAccess.biz")
            RequestID = bizObject.EAUpdate(NewRequestID, "Attribute", TransactionLogFields, LastModifiedByLogin, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        SaveAttribute.Text = Application(Session("Language") & " Modify")

        'Clean Up
        BindData()

        ' Storing the saved ID as the locked attribute makes the redirected Page_Load load this
        ' row into the edit fields.
        Session.Remove("RecordLockAssetAttributeID")
        Session.Add("RecordLockAssetAttributeID", DBID.Text)

        Session.Remove("RecordLockAssetAttributeIDTryAndGetLock")
        Session.Add("RecordLockAssetAttributeIDTryAndGetLock", DBID.Text)

        ' The redirect ends the request with a ThreadAbortException, which the handler skips so no
        ' message appears.
        Response.Redirect("assetattributes.aspx")
        Exit Sub

SaveAttribute_Click_Error:
        ' Double quotes become apostrophes and line breaks become spaces, so the description stays
        ' one valid VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


#End Region

End Class
