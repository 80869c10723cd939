Partial Class IncidentAttributes
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Error handling here is switched on only when Tracing is "False". That is the opposite of
        ' the other handlers, where "False" switches it off.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' Contact logins are sent to their console page; Response.Redirect ends the request, so
        ' nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' The script in ErrorMessage is cleared on each request so that a message box set on an
        ' earlier request is not shown again.
        ErrorMessage.Text = ""

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'Load the tool tips only on the initial page load
        If Page.IsPostBack = False Then LoadToolTips()

        ' "RecordLockIncidentID" and "RecordlockIncidentID" refer to the same session key, because
        ' session keys are not case-sensitive.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            AssetAttributeLabel.Text = "Service Request Fields for Incident " & Session("RecordLockIncidentID")
        Else
            AssetAttributeLabel.Text = "Service Request Fields"
        End If

        Dim ds As DataSet
        Dim obj As Object
        Dim dr As DataRow
        Dim IncidentID As String

        If Not IsNothing(Session("RecordlockIncidentID")) Then
            ' IncidentID becomes an empty string when no incident is selected. It is later
            ' concatenated unquoted into several filters.
            IncidentID = Session("RecordlockIncidentID")
        Else
            IncidentID = ""
        End If

        'Show/Hide Login related items
        SetLoginView()

        'Load AttributesList with Distinct PreDefinedAttributes
        If AttributesList.Items.Count < 1 Then

            ' On first fill, a blank leading item comes first, followed by the distinct predefined
            ' attribute names for the Incident module. The list's contents are kept across
            ' postbacks, so this query runs only while the list is empty.
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")

            obj = CreateObject("BizClass.NET")
            ds = obj.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Incident' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Dim row As DataRow

            For Each row In ds.Tables(0).Rows
                AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(row("AttributeName").ToString, row("AttributeName").ToString))
            Next row
            ds.Dispose()

        End If

        'Initialize ValuesList with a blank entry
        If ValuesList.Items.Count < 1 Then

            ValuesList.Items.Clear()
            ValuesList.Items.Add("")

        End If

        ' Translation runs only on the first, non-postback load, and only for languages other than
        ' English.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        'On Initial Load restore data (if necessary)
        If Page.IsPostBack = False And Not IsNothing(Session("RecordLockIncidentID")) = True Then
            ' Values saved by SaveDirtyData before a navigation are restored only on the initial
            ' load and only when an incident is selected.
            If Session("RecordLockIncidentID") = IncidentID Then
                RestoreDirtyData()
            End If
        End If

        SetLoginView()

        Dim AttributeID As Object
        ' The attribute chosen for editing is taken from the session. It is loaded into the form
        ' only on the initial load, so edits made on a postback are not overwritten.
        AttributeID = Session("RecordLockIncidentAttributeID")

        If AttributeID Is Nothing = False And Page.IsPostBack = False Then

            obj = CreateObject("BizClass.NET")

            ds = obj.EAGet("Attribute", _
                "*", _
                "EAModule = 'Incident' AND EAModuleID = " & IncidentID & " AND AttributeID = " & AttributeID, _
                99999, _
                "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each dr In ds.Tables(0).Rows

                ' Each returned field is copied into the form. For a single matching AttributeID
                ' this is one row.
                If IsDBNull(dr("Attribute").ToString) = False Then Attribute.Text = dr("Attribute").ToString
                If IsDBNull(dr("AttributeValue").ToString) = False Then
                    AttributeValueTextBox.Text = dr("AttributeValue").ToString
                    Session.Remove("IncidentAttributeBeforeValue")
                    ' The loaded value is kept in the session as the audit BeforeValue for a later
                    ' save or delete.
                    Session.Add("IncidentAttributeBeforeValue", AttributeValueTextBox.Text)
                End If
                If IsDBNull(dr("AttributeID").ToString) = False Then DBID.Text = dr("AttributeID").ToString
                If IsDBNull(dr("CreateDate").ToString) = False Then SubmitDate.Text = dr("CreateDate").ToString
                If IsDBNull(dr("LastModifiedBy").ToString) = False Then LastModifiedBy.Text = dr("LastModifiedBy").ToString
                If IsDBNull(dr("LastModifiedDate").ToString) = False Then LastModifiedDate.Text = dr("LastModifiedDate").ToString
                If IsDBNull(dr("Submitter").ToString) = False Then Submitter.Text = dr("Submitter").ToString
                ' DBID is now non-empty, so SaveAttribute_Click takes its update path; the button
                ' label shows Modify to match.
                SaveAttribute.Text = Application.Item(Session("Language") & " Modify")

            Next dr
            ds.Dispose()

        End If

        'Bind Worklogs count to top of tabbed form.
        If Not IsNothing(Session("RecordLockIncidentID")) AndAlso IsNumeric(Session("RecordLockIncidentID")) Then

            ' The tab counts are computed only for a numeric incident ID, which keeps the unquoted
            ' ID in each filter a valid number.
            obj = CreateObject("BizClass.NET")

            ds = obj.EAGet("IncidentWorkLog", _
                "IncidentID", _
                "IncidentID = " & Session("RecordLockIncidentID"), _
                999, _
                "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' A tab's style and label change only when there are matching rows. For example, 1 row
            ' gives "1 " plus the "Worklog" text and 3 rows give "3 " plus the "Worklogs" text,
            ' both looked up by language; with 0 rows the tab keeps its default look.
            If ds.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = Drawing.Color.DarkBlue
                Worklogs.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                End If
            End If

            ds.Dispose()
            obj = Nothing

            'Bind Attachment count to top of tabbed form.
            obj = CreateObject("BizClass.NET")

            ds = obj.EAGet("Attachments", _
                "EAModuleID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If

            ds.Dispose()
            obj = Nothing
            'Bind Approval count to top of tabbed form.
            obj = CreateObject("BizClass.NET")

            ds = obj.EAGet("Approval", _
                "ApprovalID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Drawing.Color.DarkBlue
                Approvals.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                Else
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                End If
            End If

            ds.Dispose()
            obj = Nothing
            'Bind Attribute Count to top of tabbed form.
            obj = CreateObject("BizClass.NET")

            ' The count counts this incident's stored attribute rows.
            ds = obj.EAGet("Attribute", _
                "AttributeID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
                End If
            End If

            ds.Dispose()
            obj = Nothing

            'Bind Impacted Area count to top of tabbed form.
            obj = CreateObject("BizClass.NET")

            ds = obj.EAGet("ImpactedArea", _
                "ImpactedAreaID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
                End If
            End If

            ds.Dispose()
            obj = Nothing

            'Bind Association count to top of tabbed form.
            obj = CreateObject("BizClass.NET")

            ' An association is counted whether this incident is the source or the target of the
            ' link.
            ds = obj.EAGet("Association", _
                "AssociationID", _
                "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", _
                999, _
                "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If

            ds.Dispose()
            obj = Nothing

        End If

        ' AttributeInitialLoad is set once per session, so this default filter is written only on
        ' the first visit.
        If Page.IsPostBack = False And IsNothing(Session("AttributeInitialLoad")) = True Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & IncidentID)
            Session.Add("AttributeInitialLoad", True)
        End If

        ' Any incident ID resets the search filter to the whole incident on every request,
        ' including postbacks. This replaces the filter left by an earlier Search_Click.
        If Trim(IncidentID).Length <> 0 Then
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & IncidentID)
        End If

        If Not IsNothing(Session("IncidentAttributesPageIndex")) = True Then
            ' The saved grid page is applied before BindData so that the grid reopens on the same
            ' page.
            DataGrid1.CurrentPageIndex = CInt(Session("IncidentAttributesPageIndex"))
        End If

        BindData()

        'HighLight Record
        If Not IsNothing(Session("HighlightedIncidentAttributeID")) Then
            ' The stored value is used as a row position within the bound page, not as a database
            ' ID. The row is painted after BindData so that the bind does not reset the colors.
            DataGrid1.SelectedIndex = CInt(Session("HighlightedIncidentAttributeID"))
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' This exit keeps the normal path out of PROC_ERR.
        Exit Sub

PROC_ERR:
        ' ThreadAbortException is skipped because Response.Redirect raises it to end the request.
        ' Double quotes become single quotes and line breaks become spaces so that the description
        ' fits inside the VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

End Class
