' Builds the asset attributes page on every request. It first turns away contact logins and
' expired or invalid sessions. It then fills the predefined attribute list and, on first load,
' copies the locked attribute record into the edit fields. Next it stores the grid's search
' criteria in Session, binds the grid and reapplies the saved page and highlighted row. Finally it
' counts related records in several categories to label each tab. Session keys carry the state
' between requests, and the order matters: criteria and page index are set before BindData, and
' the highlight is applied after it.
#Region " Imports "

Imports System.Data.SqlClient
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail

#End Region
Partial Class AssetAttributes
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If the Tracing key is absent, VB compares Nothing as an empty string, so the test fails
        ' and no handler is installed.
        If Session("Tracing") = "False" Then
            ' Errors jump to HandleExceptions only when tracing is off. With tracing on they
            ' propagate, and with it off any failure skips the rest of the load and shows its message.
            On Error GoTo HandleExceptions
        End If

        ' Response.Redirect ends the response by raising ThreadAbortException, which is why the
        ' handler at the bottom filters that exception out.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared on every request so a message from an earlier postback does not linger.
        ErrorMessage.Text = ""
        ' A missing LoggedIn key is read as an expired session, and the login page is told so
        ' through the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        If Not IsNothing(Session("CurrentAsset")) Then
            AssetAttributeLabel.Text = "Attributes for Asset " & Session("CurrentAsset")
        Else
            AssetAttributeLabel.Text = "Asset Attributes"
        End If

        ' Falls back to an empty string so the later string building and the length test at the
        ' criteria step work without a null.
        Dim RecordLockAssetID As String
        If Not IsNothing(Session("RecordlockAssetID")) Then
            RecordLockAssetID = Session("RecordlockAssetID")
        Else
            RecordLockAssetID = ""
        End If

        SetLoginView()

        'Load Attributes ListBox from predefined attributes

        Dim RS As New ADODB.Recordset
        Dim records As DataSet
        ' Filled only while the list has no items, so the query is skipped on later requests that
        ' keep the items.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            ' A blank first entry means no predefined attribute is chosen until the user picks
            ' one.
            AttributesList.Items.Add(" ")

            Dim BizEasyAccess As Object = CreateObject("EasyAccess.biz")
            RS = BizEasyAccess.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Asset' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The EOF test keeps MoveFirst from running on an empty recordset, where ADO would
            ' raise an error.
            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    ' Each item uses the attribute name for both its text and its value.
                    AttributesList.Items.Add(New ListItem(CStr(RS.Fields("AttributeName").Value), CStr(RS.Fields("AttributeName").Value)))
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            BizEasyAccess = Nothing
        End If

        Dim RecordLockAttributeID
        ' Gives the values list a single empty entry while it has nothing else.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        'translate text if other language selected
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' Unsaved edits are restored only on first load, and only when the current asset is the
        ' one holding the record lock.
        If Not Page.IsPostBack And Not IsNothing(Session("AssetID")) And Session("AssetID") = RecordLockAssetID Then
            RestoreDirtyData()
        End If
        SetLoginView()
        RecordLockAttributeID = Session("RecordLockAssetAttributeID")
        ' Not X Is Nothing parses as Not (X Is Nothing), so this runs when a locked attribute ID
        ' exists and the page is not a postback.
        If Not RecordLockAttributeID Is Nothing And Not Page.IsPostBack Then
            Dim BizEasyAccess As Object = CreateObject("EasyAccess.biz")
            ' Fetches the one locked attribute of the locked asset, with up to 99999 rows ordered
            ' by AttributeID.
            RS = BizEasyAccess.EAget("Attribute", "*", "EAModule = 'Asset' AND EAModuleID = " & RecordLockAssetID & " AND AttributeID = " & RecordLockAttributeID, 99999, "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then
                ' Each field is copied only when the column is not DBNull; otherwise the control
                ' keeps whatever text it already had.
                If Not IsDBNull(RS.Fields("Attribute").Value) Then
                    Attribute.Text = RS.Fields("Attribute").Value
                End If
                If Not IsDBNull(RS.Fields("AttributeValue").Value) Then
                    AttributeValue.Text = RS.Fields("AttributeValue").Value
                End If
                If Not IsDBNull(RS.Fields("AttributeID").Value) Then
                    DBID.Text = RS.Fields("AttributeID").Value
                End If
                If Not IsDBNull(RS.Fields("CreateDate").Value) Then
                    SubmitDate.Text = RS.Fields("CreateDate").Value
                End If
                If Not IsDBNull(RS.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = RS.Fields("LastModifiedBy").Value
                End If
                If Not IsDBNull(RS.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = RS.Fields("LastModifiedDate").Value
                End If
                If Not IsDBNull(RS.Fields("Submitter").Value) Then
                    Submitter.Text = RS.Fields("Submitter").Value
                End If
                ' The save button caption comes from the Application table entry for the current
                ' language, marking an edit of an existing record.
                SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            End If
            RS.Close()
            BizEasyAccess = Nothing
        End If


        ' The AttributeInitialLoad flag lets this branch run once per session, on a first load.
        If Not Page.IsPostBack And IsNothing(Session("AttributeInitialLoad")) Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Asset' AND EAModuleID = " & RecordLockAssetID)
            Session.Add("AttributeInitialLoad", True)
        End If

        ' Whenever a locked asset exists, the criteria are rewritten on every request, replacing
        ' anything stored earlier under that key. For example, ID "42" gives "EAModule = 'Asset'
        ' AND EAModuleID = 42".
        If Trim(RecordLockAssetID).Length <> 0 Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Asset' AND EAModuleID = " & RecordLockAssetID)
        End If

        ' The saved page index is set before BindData so the grid binds that page rather than the
        ' first.
        If Not IsNothing(Session("AssetAttributesPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("AssetAttributesPageIndex")
        End If
        BindData()
        ' This must follow BindData because SelectedItem refers to the bound rows. The stored
        ' value is used as a row index on the current page.
        If Not IsNothing(Session("HighlightedAssetAttributeID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedAssetAttributeID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If


        ' Each block below labels one tab with its related-record count. Only a count of at least
        ' one changes a label, making it bold dark blue with count text. A count of zero leaves
        ' the label as it was.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            records = New DataSet

            If Not IsNothing(Session("CurrentAsset")) Then
                Dim BizClass0 As Object = CreateObject("BizClass.NET")
                ' Components are matched on the current asset string with single quotes doubled,
                ' and rows whose ComponentID is not above zero are excluded.
                records = BizClass0.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If records.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = System.Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    ' One row gives "1 Component" and three give "3 Components". This label is
                    ' fixed English, while the other tabs read their words from Application.
                    If records.Tables(0).Rows.Count = 1 Then
                        Components.Text = records.Tables(0).Rows.Count & " Component"
                    Else
                        Components.Text = records.Tables(0).Rows.Count & " Components"
                    End If
                End If
                records.Dispose()
                BizClass0 = Nothing
            End If

            Dim BizClass1 As Object = CreateObject("BizClass.NET")
            records = BizClass1.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = System.Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    ' The word is looked up in Application under the language plus a suffix, e.g.
                    ' "English License" when Language is "English".
                    Licenses.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If
            records.Dispose()
            BizClass1 = Nothing

            Dim BizClass As Object = CreateObject("BizClass.NET")
            records = BizClass.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")
                Else
                    Attributes.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If
            records.Dispose()
            BizClass = Nothing

            Dim BizClass2 As Object = CreateObject("BizClass.NET")
            records = BizClass2.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = System.Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Finances.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Finances.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If
            records.Dispose()
            BizClass2 = Nothing

            Dim BizClass3 As Object = CreateObject("BizClass.NET")
            records = BizClass3.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
                End If
            End If
            records.Dispose()
            BizClass3 = Nothing

            Dim BizClass4 As Object = CreateObject("BizClass.NET")
            ' Associations are counted in both directions, whether the asset is the source or the
            ' associated side.
            records = BizClass4.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Associations.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            records.Dispose()
            BizClass4 = Nothing

            Dim BizClass5 As Object = CreateObject("BizClass.NET")
            records = BizClass5.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            records.Dispose()
            BizClass5 = Nothing

            Dim BizClass6 As Object = CreateObject("BizClass.NET")
            ' Audit rows are matched on their ID column rather than EAModuleID.
            records = BizClass6.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If records.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If records.Tables(0).Rows.Count = 1 Then
                    Audit.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Audit.Text = records.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If
            records.Dispose()
            BizClass6 = Nothing
        End If

        ' Keeps the normal path from falling through into the handler.
        Exit Sub

' A handled error ends here and its description is shown on the page.
HandleExceptions:
        ' The thread abort from a redirect is not shown as an error, so only real failures put
        ' text in ErrorMessage.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Err.Description

    End Sub

End Class
