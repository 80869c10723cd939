' Fills the change worklog page on each load from session state, application-level localized
' strings and a late-bound business object. It sends contact logins away, sets the culture and
' heading, and stops early when no change is locked or the change ID is -1. Otherwise it loads the
' selected worklog on first load, binds the worklog grid, applies highlight and lock state, then
' queries each related module for the change and shows its row count on that module's button or
' label. When session tracing is "False", any error ends the load and its text is shown in
' ErrorMessage.
Option Strict Off
Imports System.Web
Imports System.Web.Mail
Imports ADODB
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ChangeWorklog
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objBizBDO As Object
        Dim objBizDS As DataSet

        'put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' Only when Tracing is "False" do errors jump to PageError and end the load with the
            ' error text shown. Otherwise they surface as normal page errors.
            On Error GoTo PageError
        End If

        ' Contact logins are redirected to the console page. Response.Redirect ends the request by
        ' throwing ThreadAbortException, which is why the error handler at the end ignores that
        ' exception type.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Cleared first so that a message from an earlier postback does not stay on screen.
        ErrorMessage.Text = ""

        ' A stored LCID of zero or no stored LCID leaves the session culture as it is. Otherwise
        ' dates and numbers on this page use that culture.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        If Not Page.IsPostBack Then
            LoadToolTip()
        End If

        ' Localized text is read from Application under a key made of the language name and an
        ' English phrase, so language "English" reads key "English Worklogs for Change". The
        ' change ID is appended after a space.
        WorklogLabel.Text = Application(Session("Language") & " Worklogs for Change") & " " & Session("RecordLockChangeID")

        ' Translation runs only on the first load for non-English users, since a postback keeps
        ' the translated control text.
        If Session("Language") <> "English" And Not (Page.IsPostBack) Then
            Translate()
        End If

        Session.Remove("WorklogTimeEntryRedirect")

        ' With no locked change there is nothing to show, so the page stays with only the heading.
        If Session("RecordLockChangeID") Is Nothing Then
            Exit Sub
        End If

        Select Case Session("RecordLockChangeID")
            ' A change ID of -1 shows a localized license-expired message box through a
            ' client-side script written into ErrorMessage, and then stops, so nothing else is
            ' loaded.
            Case Is = -1
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLia sales at 555-0100 or 555-0199 or visit our web site at http://www.BeldaLia.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Case Else
                ' When a worklog is selected, the heading names both the worklog ID and the change
                ' ID.
                If Not IsNothing(Session("RecordLockChangeWorkLogID")) Then
                    WorklogLabel.Text = Application(Session("Language") & " WorkLog") & " " & Session("RecordLockChangeWorkLogID") & " " & Application(Session("Language") & " for Change") & " " & Session("RecordLockChangeID")
                End If

                If Not Page.IsPostBack Then
                    RestoreDirtyData()

                    ' Removing the key first means a request without a referrer leaves no LastPage
                    ' from an earlier visit.
                    Session.Remove("LastPage")
                    If Not Request.UrlReferrer Is Nothing Then
                        Session.Add("LastPage", Request.UrlReferrer.ToString)
                    End If
                End If

                ' On first load with a selected worklog, the fields are filled from that one
                ' ChangeWorkLog row. Each database null leaves its control unchanged.
                If Not Session("RecordLockChangeWorkLogID") Is Nothing And Not Page.IsPostBack Then
                    Dim objRS As New ADODB.Recordset()

                    WorklogLabel.Text = Application(Session("Language") & " WorkLog") & " " & Session("RecordLockChangeWorkLogID") & " " & Application(Session("Language") & " For Change") & " " & Session("RecordLockChangeID")

                    ' This business object returns an ADODB recordset, so its fields are read as
                    ' objRS(name).Value.
                    objBizBDO = CreateObject("BeldaLia.biz")
                    objRS = objBizBDO.EAGet("ChangeWorkLog", "*", "ChangeWorkLogID = " & Session("RecordLockChangeWorkLogID"), 1, "ChangeWorkLogID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If IsDBNull(objRS("Comments").Value) = False Then
                        WorklogEntry.Text = objRS("Comments").Value
                    End If
                    If IsDBNull(objRS("HoursWorked").Value) = False Then
                        WorklogDuration.Text = objRS("HoursWorked").Value
                    End If
                    If IsDBNull(objRS("WorkLogDate").Value) = False Then
                        WorklogDate.Text = objRS("WorkLogDate").Value
                    End If
                    If IsDBNull(objRS("Submitter").Value) = False Then
                        Submitter.Text = objRS("Submitter").Value
                    End If
                    If IsDBNull(objRS("LastModifiedDate").Value) = False Then
                        LastModifiedDate.Text = objRS("LastModifiedDate").Value
                    End If
                    If IsDBNull(objRS("CreateDate").Value) = False Then
                        CreateDate.Text = objRS("CreateDate").Value
                    End If
                    If IsDBNull(objRS("LastModifiedBy").Value) = False Then
                        LastModifiedBy.Text = objRS("LastModifiedBy").Value
                    End If

                    ' After a worklog is loaded the add button becomes Modify and Delete is
                    ' enabled, so saving updates the selected row.
                    WorklogID.Text = Session("RecordLockChangeWorkLogID")

                    AddWorklog.Text = Application(Session("Language") & " Modify")
                    DeleteWorklog.Enabled = True

                End If

                ' The remembered grid page is set before BindData so the grid binds on the page
                ' the user last viewed.
                If Not IsNothing(Session("ChangeWorklogSelectionPageIndex")) Then
                    DataGrid1.CurrentPageIndex = Session("ChangeWorklogSelectionPageIndex")
                End If

                If Not IsNothing(Session("RecordLockChangeID")) Then
                    BindData()
                End If

                ' The stored highlighted index selects a row on the current grid page and colors
                ' it gray on white. That index must fall within the bound page, since SelectedItem
                ' is used directly. With no highlight, Clear is enabled and Delete is disabled.
                If Not IsNothing(Session("HighlightedChangeWorklog")) Then
                    DataGrid1.SelectedIndex = Session("HighlightedChangeWorklog")
                    DataGrid1.SelectedItem.BackColor = Color.Gray
                    DataGrid1.SelectedItem.ForeColor = Color.White
                Else
                    ClearWorklog.Enabled = True
                    DeleteWorklog.Enabled = False
                End If

                ' On first load with a selected worklog, the entry, date and duration are replaced
                ' by the highlighted values kept in session, after the record values set above.
                If Not IsNothing(Session("RecordLockChangeWorklogID")) And Not Page.IsPostBack Then
                    WorklogID.Text = Session("RecordLockChangeWorklogID")
                    DeleteWorklog.Enabled = True
                    DeleteWorklog.Text = Application(Session("Language") & " Delete")
                    WorklogEntry.Text = Session("HighlightedChangeWorklogEntry")
                    WorklogDate.Text = Session("HighlightedChangeWorklogDate")
                    WorklogDuration.Text = Session("HighlightedChangeWorklogDuration")
                End If

                ' A locked change disables every editing control and Delete. Clear stays enabled,
                ' so the form can still be reset but nothing can be saved.
                If Not IsNothing(Session("ChangeLocked")) Then
                    If Session("ChangeLocked") = "True" Then
                        WorklogEntry.Enabled = False
                        AddWorklog.Enabled = False
                        DeleteWorklog.Enabled = False
                        ClearWorklog.Enabled = True
                        WorklogDate.Enabled = False
                        WorklogDuration.Enabled = False
                    End If
                End If

                If Not Page.IsPostBack Then
                    ' On first load this second restore runs after the record, highlight and lock
                    ' values have been applied, so whatever it restores comes last.
                    RestoreDirtyData()
                End If

                ' Each block from here on counts one related module for the change. No rows leaves
                ' the control as it is. One row shows the count with the singular localized word,
                ' and more rows show the plural, so 3 task rows give "3" and the text under key
                ' "<language> Tasks". Found counts turn the control dark blue and bold.
                objBizDS = New DataSet()
                objBizBDO = Nothing
                ' This business object returns a DataSet, and only Tables(0) is read for its row
                ' count.
                objBizBDO = CreateObject("BizClass.NET")
                objBizDS = objBizBDO.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Worklogs.ForeColor = Color.DarkBlue
                    Worklogs.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Worklogs.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")

                    Else
                        Worklogs.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")

                    End If

                End If

                ' Each DataSet is disposed and both references are dropped before the next block
                ' creates a fresh object, so counts never carry over between modules.
                objBizDS.Dispose()

                objBizDS = Nothing

                objBizBDO = Nothing
                objBizDS = New DataSet()
                objBizBDO = CreateObject("BizClass.NET")
                ' Impacted areas, tasks, approvals, finances and attachments all link to the
                ' change through EAModule 'Change' and EAModuleID.
                objBizDS = objBizBDO.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    ImpactedAreas.ForeColor = Color.DarkBlue
                    ImpactedAreas.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        ImpactedAreas.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Area")
                    Else
                        ImpactedAreas.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Areas")
                    End If
                End If

                objBizDS.Dispose()

                objBizDS = Nothing
                objBizBDO = Nothing
                objBizDS = New DataSet()
                objBizBDO = CreateObject("BizClass.NET")
                objBizDS = objBizBDO.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    TasksButton.ForeColor = Color.DarkBlue
                    TasksButton.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        TasksButton.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Task")
                    Else
                        TasksButton.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Tasks")
                    End If
                End If

                objBizDS.Dispose()

                objBizDS = Nothing

                objBizBDO = Nothing
                objBizDS = New DataSet()
                objBizBDO = CreateObject("BizClass.NET")
                objBizDS = objBizBDO.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    ApprovalsButton.ForeColor = Color.DarkBlue
                    ApprovalsButton.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        ApprovalsButton.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                    Else
                        ApprovalsButton.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                    End If

                End If

                objBizDS.Dispose()

                objBizDS = Nothing

                objBizBDO = Nothing
                objBizDS = New DataSet()
                objBizBDO = CreateObject("BizClass.NET")
                objBizDS = objBizBDO.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Finances.ForeColor = Color.DarkBlue
                    Finances.Font.Bold = True
                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Finances.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
                    Else
                        Finances.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
                    End If
                End If

                objBizDS.Dispose()

                objBizDS = Nothing
                objBizBDO = Nothing
                objBizDS = New DataSet()

                objBizBDO = CreateObject("BizClass.NET")
                ' Associations are counted from both sides, matching rows where the change is
                ' either the source module or the associated module.
                objBizDS = objBizBDO.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Associations.ForeColor = Color.DarkBlue
                    Associations.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Associations.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                    Else
                        Associations.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                    End If

                End If

                objBizDS.Dispose()

                objBizDS = Nothing

                objBizBDO = Nothing
                objBizDS = New DataSet()

                objBizBDO = CreateObject("BizClass.NET")
                objBizDS = objBizBDO.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Attachments.ForeColor = Color.DarkBlue
                    Attachments.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Attachments.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                    Else
                        Attachments.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                    End If

                End If

                objBizDS.Dispose()

                objBizDS = Nothing

                objBizBDO = Nothing
                objBizDS = New DataSet()

                objBizBDO = CreateObject("BizClass.NET")
                ' Audit rows match the change on the ID column instead of EAModuleID.
                objBizDS = objBizBDO.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Me.Audit.ForeColor = Color.DarkBlue
                    Me.Audit.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Me.Audit.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
                    Else
                        Me.Audit.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
                    End If
                End If

                objBizDS.Dispose()

                objBizDS = Nothing
                objBizBDO = Nothing
                objBizDS = New DataSet()
                objBizBDO = CreateObject("BizClass.NET")
                ' Attribute rows are shown under the localized "Request Field" and "Request
                ' Fields" labels.
                objBizDS = objBizBDO.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If objBizDS.Tables(0).Rows.Count > 0 Then
                    Attributes.ForeColor = Color.DarkBlue
                    Attributes.Font.Bold = True

                    If objBizDS.Tables(0).Rows.Count = 1 Then
                        Attributes.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Field")
                    Else
                        Attributes.Text = objBizDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Fields")
                    End If
                End If

                objBizDS.Dispose()

                objBizDS = Nothing
                objBizBDO = Nothing

        End Select
        ' Leaving here keeps a normal run from falling into the PageError label below.
        Exit Sub

PageError:
        ' ThreadAbortException is skipped because a redirect raises it on purpose. Any other error
        ' text is HTML-encoded before display so it renders as plain text.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Server.HtmlEncode(Err.Description)

    End Sub

End Class
