Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Web.SessionState


Partial Public Class ServiceRequest
   Inherits System.Web.UI.Page

   Private Sub PreviousButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
      ' When Session("Tracing") is "False", any runtime error jumps to ErrorHandler and the sub
      ' ends quietly; otherwise errors propagate to the page.
      If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

      Dim sExecuteResult As String, aCriteria(255) As Object
      Dim sCriteria As String
      Dim lSQLCode As VariantType, bReturnFlag As Boolean, lReturnCode As VariantType
      Dim oRS As New ADODB.Recordset, oBiz As Object

      ' GET THE VALUES FROM DATAGRID CONTROL AND SAVE IT FOR DIRTY DATA
      SaveDirtyData()

      ' RELEASE THE RECORD LOCK
      ' ---------------------------------------------------------------------------
      If Not IsNothing(Session("RecordLockIncidentAttributeID")) Then
         ' The lock ID is later concatenated unquoted into sCriteria, so this check keeps that
         ' fragment numeric.
         If IsNumeric(Session("RecordLockIncidentAttributeID")) Then

            ' Len is used as a truth test, so an empty or blank box still writes Attribute as an
            ' empty string.
            If Len(Trim(RequestField.Text)) Then
               ' Single quotes are doubled so the text stays inside its quoted SQL literal.
               aCriteria(0) = "Attribute = '" & Replace(Trim(RequestField.Text), "'", "''") & "'"
            Else
               aCriteria(0) = "Attribute = ''"
            End If

            If Len(Trim(RequestFieldValue.Text)) Then
               aCriteria(1) = "AttributeValue = '" & Replace(Trim(RequestFieldValue.Text), "'", "''") & "'"
            Else
               aCriteria(1) = "AttributeValue = ''"
            End If

            '---------------------------------------------------------------
            ' THE ONLY COLUMN I'M UPDATING HERE ARE LAST_MODIFIED_DATE AND
            ' LAST_MODIFIED_BY WHICH HOLD THE CURRENT DATE AND USER
            '---------------------------------------------------------------
            aCriteria(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

            ' Only slots 0, 1, 4, 6 and 8 of aCriteria are filled here; the others stay Nothing.
            If Len(Trim(Now)) And IsDate(Now) Then
               Dim sTime As String = ""
               ' The parts are not zero padded, so 9:05:03 becomes "9:5:3".
               Dim dtNow As Date = Now
               sTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
               aCriteria(6) = "LastModifiedDate = '" & Trim(sTime) & "'"
            Else
               aCriteria(6) = "LastModifiedDate = NULL"
            End If

            If Len(Trim(Session("LoginID"))) Then
               aCriteria(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            sCriteria = "AttributeID = " & Session("RecordLockIncidentAttributeID")
            sExecuteResult = Replace(Session("LoginID"), "'", "''")

            ' The same lock ID is passed to EAUpdate and to CheckNotificationCriteria, so the
            ' check runs against the row just updated.
            lSQLCode = Session("RecordLockIncidentAttributeID")
            oBiz = CreateObject("EasyAccess.biz")
            lReturnCode = oBiz.EAUpdate(lSQLCode, "Attribute", sCriteria, sExecuteResult, aCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            ' CHECK NOTIFICATION CRITERIA AND SEND EMAIL MESSAGE IF IT MEETS CRITERIA
            ' ----------------------------------------------------------------------------------------
            oBiz = CreateObject("EasyAccess.biz")
            ' This check runs only when a numeric lock ID exists, and always after EAUpdate.
            bReturnFlag = oBiz.CheckNotificationCriteria(lSQLCode, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
         End If
      End If

      ' HIGHLIGHT THE PREVIOUS ROW ON THE DATAGRID
      ' -------------------------------------------------------------
      If Not IsNothing(Session("HighlightedServiceRequestAttributeID")) Then
         ' The stored value is the grid's zero-based SelectedIndex, so 3 selects index 2 and
         ' stores 2; 1 or less wraps to the last row.
         If Session("HighlightedServiceRequestAttributeID") > 0 Then
            ' SELECT THE CURRENT ROW WHICH IS (A CALLED PARAMETER MINUS 1)
            DataGrid1.SelectedIndex = Session("HighlightedServiceRequestAttributeID") - 1
            DataGrid1.SelectedItem.BackColor = Drawing.Color.LightSteelBlue
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White

            ' Remove Session Variable HighlightedServiceRequestAttributeID from Session object.
            ' --------------------------------------------------------------
            Session.Remove("HighlightedServiceRequestAttributeID")

            ' Add Session Variable HighlightedServiceRequestAttributeID to Session object.
            ' --------------------------------------------------------------------------------
            Session.Add("HighlightedServiceRequestAttributeID", DataGrid1.SelectedIndex)
         Else
            ' YOU ARE ON THE FIRST PAGE OR FIRST ROW ON THE DATAGRID, SO SELECT THE LAST ROW ON DATAGRID
            DataGrid1.SelectedIndex = DataGrid1.Items.Count - 1
            ' The colours are set on the selected item before the session values are replaced and
            ' the page redirects.
            DataGrid1.SelectedItem.BackColor = Drawing.Color.LightSteelBlue
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White

            ' Remove Session Variable HighlightedServiceRequestAttributeID from Session object.
            ' --------------------------------------------------------------
            Session.Remove("HighlightedServiceRequestAttributeID")

            ' Add Session Variable HighlightedServiceRequestAttributeID to Session object.
            ' --------------------------------------------------------------------------------
            Session.Add("HighlightedServiceRequestAttributeID", DataGrid1.SelectedIndex)
         End If
      End If

      ' WHEN USER IS CLICKED ON PREVIOUS PAGE BUTTON, SAVE CURRENT ATTRIBUTEID VALUE INTO SESSION OBJECT AND USE IT.
      ' ---------------------------------------------------------------------------------------------
      If Not IsNothing(DataGrid1.SelectedItem) Then
         ' Remove Session Variable RecordLockIncidentAttributeID from Session object.
         ' --------------------------------------------------------------
         Session.Remove("RecordLockIncidentAttributeID")

         ' Add Session Variable RecordLockIncidentAttributeID to Session object.
         ' --------------------------------------------------------------------------------
         Session.Add("RecordLockIncidentAttributeID", DataGrid1.SelectedItem.Cells(0).Text.ToString)
      End If

      ' WHEN USER IS CLICKED ON PREVIOUS PAGE BUTTON, CALL THE PREVIOUS PAGE
      Response.Redirect("ServiceRequest.aspx")

      ' Keeps the normal path from falling through into the handler label.
      Exit Sub

' Errors trapped here skip every remaining step, including the redirect.
ErrorHandler:
   End Sub

   Private Sub AddNewSetOfRequestFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewSetOfRequestFields.Click
      ' Same tracing rule as the Previous button: the handler is armed only when tracing is
      ' "False".
      If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

      Dim aCriteria(255) As Object
      Dim sCriteria As String, lRecsAffected As Long, iReturnCode As Object
      Dim lSQLCode As Long, sExecuteResult As String
      Dim oBiz As Object
      Dim oRS As New ADODB.Recordset

      ' GET THE PREDEFINED SERVICE REQUEST FIELDS
      '--------------------------------------------------------------------------------------------------
      oBiz = CreateObject("EasyAccess.biz")
      ' All predefined fields are read before any write, up to 9999 rows in Attribute order; the
      ' session ID is concatenated unquoted.
      oRS = oBiz.EAGet("Attribute", "*", "EAModule = 'Incident' and EAModuleID = " & Session("PreDefinedServiceRequestID"),
                                         9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

      ' The separator row is saved first, so the copied fields follow it.
      aCriteria(0) = "Attribute = '*********  Next Set of Request Fields *********'"
      aCriteria(1) = "AttributeValue = 'Please provide comment here...'"
      ' The separator is always filed under 'Incident', while the copied rows choose their module
      ' from the request type.
      aCriteria(2) = "EAModule = 'Incident'"
      ' Rows go to the locked service request, not to the predefined set they are copied from.
      aCriteria(3) = "EAModuleID = " & Session("RecordLockServiceRequestID")
      aCriteria(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

      If Len(Trim(Now)) And IsDate(Now) Then
         Dim sTime As String = ""
         Dim dtNow As Date = Now
         sTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
         aCriteria(6) = "LastModifiedDate = '" & Trim(sTime) & "'"
      Else
         aCriteria(6) = "LastModifiedDate = NULL"
      End If

      If Len(Trim(Session("LoginID"))) Then
         aCriteria(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
      End If

      sCriteria = "AttributeID = " & Session("RecordLockIncidentAttributeID")
      sExecuteResult = Replace(Session("LoginID"), "'", "''")

      lSQLCode = Session("RecordLockIncidentAttributeID")
      oBiz = CreateObject("EasyAccess.biz")
      lRecsAffected = oBiz.EASave("Attribute", "AttributeID", aCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
      oBiz = Nothing

      ' CHECK NOTIFICATION CRITERIA AND SEND EMAIL MESSAGE IF IT MEETS CRITERIA
      ' ----------------------------------------------------------------------------------------
      oBiz = CreateObject("EasyAccess.biz")
      ' The check is keyed on the row just saved.
      iReturnCode = oBiz.CheckNotificationCriteria(lRecsAffected, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
      oBiz = Nothing

      '-------------------------------------------------------------------------------------------------------
      ' NOW YOU NEED TO DRAG ALL THE VALUES FROM THE ABOVE RECORDSET WHICH YOU SELECTED FROM ATTRIBUTELIST
      ' AND INSERT INTO ATTRIBUTE TABLE WITH INSERT COMMAND WITHOUT CONFLICT ANYBODY EXISTING DATA.
      '--------------------------------------------------------------------------------------------------------
      Do While Not oRS.EOF
         ' The field name is copied as stored, while its value is trimmed.
         aCriteria(0) = "Attribute = '" & Replace(oRS.Fields("Attribute").Value, "'", "''") & "'"
         aCriteria(1) = "AttributeValue = '" & Replace(Trim(oRS.Fields("AttributeValue").Value), "'", "''") & "'"
         ' Only an exact "Incident Request" maps to 'Incident'; any other value, including a
         ' missing one, maps to 'Change'.
         If (Session("RecordLockPreDefinedServiceRequestType") = "Incident Request") Then
            aCriteria(2) = "EAModule = 'Incident'"
         Else
            aCriteria(2) = "EAModule = 'Change'"
         End If
         aCriteria(3) = "EAModuleID = " & Session("RecordLockServiceRequestID")
         aCriteria(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

         If Len(Trim(Now)) And IsDate(Now) Then
            Dim sTime As String = ""
            Dim dtNow As Date = Now
            sTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            aCriteria(6) = "LastModifiedDate = '" & Trim(sTime) & "'"
         Else
            aCriteria(6) = "LastModifiedDate = NULL"
         End If

         If Len(Trim(Session("LoginID"))) Then
            aCriteria(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
         End If

         sCriteria = "AttributeID = " & Session("RecordLockIncidentAttributeID")
         sExecuteResult = Replace(Session("LoginID"), "'", "''")

         lSQLCode = Session("RecordLockIncidentAttributeID")
         oBiz = CreateObject("EasyAccess.biz")
         ' aCriteria is reused for every row, so each save overwrites the same slots with this
         ' row's values.
         lRecsAffected = oBiz.EASave("Attribute", "AttributeID", aCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
         oBiz = Nothing

         ' CHECK NOTIFICATION CRITERIA AND SEND EMAIL MESSAGE IF IT MEETS CRITERIA
         ' ----------------------------------------------------------------------------------------
         oBiz = CreateObject("EasyAccess.biz")
         iReturnCode = oBiz.CheckNotificationCriteria(lRecsAffected, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
         oBiz = Nothing

         ' MOVETO NEXTROW
         ' --------------------------------------------------------------------
         oRS.MoveNext()
      Loop
      ' If the loop stops on an error, the rows saved before it stay saved.
      oRS.Close()
      oBiz = Nothing

      ' BIND THE DATA TO GRID
      ' ----------------------------------------
      BindData()

      Exit Sub

ErrorHandler:
   End Sub

End Class
