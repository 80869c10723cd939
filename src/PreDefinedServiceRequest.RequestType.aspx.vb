' Handles postback events for a page that maintains predefined service requests: confirming
' deletion of a request attribute, moving to other pages, and reloading the Product, Status and
' SLA drop-down lists when the request type changes. Every data access creates the EasyAccess.biz
' COM object by ProgID and passes it the caller's login type, login ID and session ID. List data
' comes back as ADODB recordsets that are walked row by row into list items. State is shared
' through Session: login and language values, record-lock values that must already be set when
' these handlers run, and highlight and paging keys that Yes_Click clears.
Imports Microsoft.Win32
Imports System.Drawing.Color
Imports System.DirectoryServices
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' When tracing is off, any runtime error jumps to PROC_ERR, which just ends the sub, so a
        ' failed delete leaves the buttons and fields as they were and shows no message; with any
        ' other Tracing value, errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' A session without a login goes to the login page; Redirect with one argument ends the
        ' response, so the delete below does not run.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As Object
        Dim attributeWhereClause As String
        Dim ObjRs As New ADODB.Recordset

        ' The ID of the attribute confirmed for deletion is read from Session; for example, an ID
        ' of 42 gives the clause "AttributeID = 42".
        attributeWhereClause = "AttributeID = " & Session("RecordLockPreDefinedServiceRequestAttributeID")

        ' Deletes the matching rows from the Attribute table through the business object; its
        ' return value is kept in bizObject but not examined.
        bizObject = CreateObject("EasyAccess.biz").EADelete("Attribute", attributeWhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ObjRs = Nothing

        ' Rebinds the page's data after the delete so the removed attribute no longer appears.
        BindData()
        ' Captions are looked up in Application state by a language-prefixed key, e.g. a Language
        ' of "English" reads "English Save".
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        ' Removing these keys drops the highlighted row, the locked attribute and the saved page
        ' index, so the next selection starts without them.
        Session.Remove("HighlightedPreDefinedServiceRequestAttributeID")
        Session.Remove("RecordLockPreDefinedServiceRequestAttributeID")
        Session.Remove("ServiceRequestAttributesPageIndex")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        ' Restores the normal state: Delete is usable again and the Yes/No confirmation buttons
        ' are disabled until another delete is requested.
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        RequestField.Text = ""
        RequestFieldValue.Text = ""

PROC_ERR:
    End Sub

    Private Sub PreDefinedServiceRequestSearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreDefinedServiceRequestSearchButton.Click

        Response.Redirect("PreDefinedServiceRequestSearch.aspx")

    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' While a saved record is being edited (IncidentID not blank), reverts the blocked type
    ''' switches; otherwise reloads the lists for the newly selected type.
    ''' </summary>
    Private Sub RequestType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequestType.SelectedIndexChanged

        Dim bizObject As Object
        Dim ObjRs As New ADODB.Recordset

        'if editing record and type is Incident Request, disable ability to change request type to change request
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" And RequestType.SelectedIndex = 1 And Not Trim(IncidentID.Text) = "" Then
            ' Index 0 is treated as the Incident entry and index 1 as the Change entry, so this
            ' puts the list back on the saved Incident type.
            RequestType.SelectedIndex = 0
            ' The message is written into the ErrorMessage label as a client-side VBScript MsgBox,
            ' titled with the session's MsgBoxTitle value.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot change the Request Type once it has been saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'if editing record and type is Change Request, disable ability to change request type to incident request
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" And RequestType.SelectedIndex = 0 And Not Trim(IncidentID.Text) = "" Then
            RequestType.SelectedIndex = 1
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot change the Request Type once it has been saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'if editing record and type is Requisition Request, disable ability to change request type to incident request
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" And RequestType.SelectedIndex = 0 And Not Trim(IncidentID.Text) = "" Then
            ' The Requisition entry is located by its value rather than a fixed index, then
            ' reselected.
            RequestType.SelectedIndex = RequestType.Items.IndexOf(RequestType.Items.FindByValue("Requisition"))
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot change the Request Type once it has been saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The three type blocks test SelectedValue separately; a value other than Incident, Change
        ' or Requisition leaves all lists untouched.
        If RequestType.SelectedValue = "Incident" Then

            'Populating Product for newly selected Type = Incident
            Product.Items.Clear()
            ' A blank first entry means no product is chosen by default after the reload.
            Product.Items.Add("")
            bizObject = CreateObject("EasyAccess.biz")
            ObjRs = bizObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The EOF test keeps MoveFirst from being called on an empty recordset, which ADO
            ' reports as an error.
            If Not ObjRs.EOF = True Then
                ObjRs.MoveFirst()
                Do Until ObjRs.EOF
                    Product.Items.Add(ObjRs.Fields.Item("Product").Value)
                    ObjRs.MoveNext()
                Loop
            End If
            ' Each list uses its own business object and recordset, closed and released before the
            ' next list is loaded.
            ObjRs.Close()
            bizObject = Nothing

            'Populating Status for newly selected Type = Incident
            Status.Items.Clear()
            bizObject = CreateObject("EasyAccess.biz")
            ObjRs = bizObject.getStatusList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Add a blank option
            Status.Items.Add(" ")

            If Not ObjRs.EOF = True Then
                ObjRs.MoveFirst()
                Do Until ObjRs.EOF
                    ' Null statuses are skipped because converting DBNull to a string for the list
                    ' item would raise an error.
                    If Not IsDBNull(ObjRs.Fields.Item("Status").Value) Then Status.Items.Add(ObjRs.Fields.Item("Status").Value)
                    ObjRs.MoveNext()
                Loop
            End If
            ObjRs.Close()
            bizObject = Nothing

            SLA.Items.Clear()
            ' The list was cleared just above, so this test always passes and the SLA list is
            ' always reloaded for incidents.
            If SLA.Items.Count < 1 Then
                SLA.Items.Add(" ")
                bizObject = CreateObject("EasyAccess.biz")
                ObjRs = bizObject.getSLAShortList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not ObjRs.EOF = True Then
                    ObjRs.MoveFirst()
                    Do Until ObjRs.EOF
                        If Not IsDBNull(ObjRs.Fields.Item("SLAName").Value) Then SLA.Items.Add(ObjRs.Fields.Item("SLAName").Value)
                        ObjRs.MoveNext()
                    Loop
                End If
                ObjRs.Close()
                bizObject = Nothing
            End If
        End If

        ' Loads the same three lists as the Incident block, but filtered by "Change" and with
        ' Status loaded before Product.
        If RequestType.SelectedValue = "Change" Then

            'Populating Status for newly selected Type = Change
            Status.Items.Clear()
            bizObject = CreateObject("EasyAccess.biz")
            ObjRs = bizObject.getStatusList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Add a blank option
            Status.Items.Add(" ")

            If Not ObjRs.EOF = True Then
                ObjRs.MoveFirst()
                Do Until ObjRs.EOF
                    If Not IsDBNull(ObjRs.Fields.Item("Status").Value) Then Status.Items.Add(ObjRs.Fields.Item("Status").Value)
                    ObjRs.MoveNext()
                Loop
            End If
            ObjRs.Close()
            bizObject = Nothing

            'Populating Product for newly selected Type = Change
            Product.Items.Clear()
            Product.Items.Add("")
            bizObject = CreateObject("EasyAccess.biz")
            ObjRs = bizObject.getProductlist("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not ObjRs.EOF = True Then
                ObjRs.MoveFirst()
                Do Until ObjRs.EOF
                    Product.Items.Add(ObjRs.Fields.Item("Product").Value)
                    ObjRs.MoveNext()
                Loop
            End If
            ObjRs.Close()
            bizObject = Nothing

            SLA.Items.Clear()
            If SLA.Items.Count < 1 Then
                SLA.Items.Add(" ")
                bizObject = CreateObject("EasyAccess.biz")
                ObjRs = bizObject.getSLAShortList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not ObjRs.EOF = True Then
                    ObjRs.MoveFirst()
                    Do Until ObjRs.EOF
                        If Not IsDBNull(ObjRs.Fields.Item("SLAName").Value) Then SLA.Items.Add(ObjRs.Fields.Item("SLAName").Value)
                        ObjRs.MoveNext()
                    Loop
                End If
                ObjRs.Close()
                bizObject = Nothing
            End If

        End If

        If RequestType.SelectedValue = "Requisition" Then

            'Populating Product for newly selected Type = Requisition
            Product.Items.Clear()
            Product.Items.Add("")
            bizObject = CreateObject("EasyAccess.biz")
            ObjRs = bizObject.getProductlist("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not ObjRs.EOF = True Then
                ObjRs.MoveFirst()
                Do Until ObjRs.EOF
                    Product.Items.Add(ObjRs.Fields.Item("Product").Value)
                    ObjRs.MoveNext()
                Loop
            End If
            ObjRs.Close()
            bizObject = Nothing
            ' Requisitions do not reload the SLA list; instead the SLA and Resolution controls and
            ' their labels are disabled, and only this branch changes their Enabled state.
            SLA.Enabled = False
            SLALabel.Enabled = False
            Resolution.Enabled = False
            ResolutionLabel.Enabled = False

            Status.Items.Clear()
            ' The list was just cleared, so the blank entry and the requisition statuses are
            ' always added.
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
                bizObject = CreateObject("EasyAccess.biz")
                ObjRs = bizObject.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not ObjRs.EOF = True Then
                    ObjRs.MoveFirst()
                    Do Until ObjRs.EOF
                        If Not IsDBNull(ObjRs.Fields.Item("Status").Value) Then Status.Items.Add(ObjRs.Fields.Item("Status").Value)
                        ObjRs.MoveNext()
                    Loop
                End If
                ObjRs.Close()
                bizObject = Nothing
            End If

        End If

    End Sub

    Protected Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        ' Despite the handler's name, this button opens the administrator console page.
        Response.Redirect("AdministratorConsole.aspx")

    End Sub

End Class
