' Prepares the incident resolution form on each load of the page. Contact logins are sent back to
' their console page. For others, the Status, ClosureSource and RootCause lists are filled from
' the business object while they are empty. On a first load of an incident whose ID is held in
' session state, the stored resolution fields are copied into the controls, and the counts of
' linked worklogs, attachments, approvals, request fields, impacted areas and associations are
' shown on their buttons. Session state carries the incident ID, language, login details and lock
' flag, and every lookup goes through the same late-bound BizClass.NET call. Lock handling and
' restoring of dirty data run last, after the database values are in place.
Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Handles every request, first load and postback alike; most database reads are limited to the
    ''' first load, while the dropdown fill depends only on whether the lists are still empty.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' When tracing is off, any runtime error below jumps to ErrorHandler, which shows it in a
            ' message box; the page is left partly filled. When tracing is on, errors are raised
            ' normally.
            On Error GoTo ErrorHandler
        End If
        ' Contact and LDAP-Contact logins may not use this page. Response.Redirect ends the
        ' request by raising a thread abort, and the handler at the end ignores that exception.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        Dim rstTemp As DataSet
        Dim objTemp As Object
        Dim rowTemp As DataRow
        Dim intCounter As Integer
        Dim strTempContact As String
        Dim strTempOwner As String
        Dim intTempImpact As Integer
        Dim strTempImpact As String
        Dim strIncidentArray As Array
        Dim strSQLSearchCriteria As String
        Dim objTemp2 As Object
        Dim strRootCause As String
        Dim strClosureSource As String
        Dim strStateCode As String
        Dim strLocation As String
        Dim intTotalImpact As Integer
        Dim intTotalUrgency As Integer
        Dim strMultiTenant As String
        Dim strHomeClient As String
        Dim strDepartment As String
        'Check the session LCID and set the locale
        ErrorMessage.Text = ""

        ' A stored LCID of zero leaves the session's current locale unchanged; any other value
        ' becomes the session locale, which governs how dates and numbers are formatted.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        'populate the Status dropdown
        If Status.Items.Count < 1 Then
            ' The blank first entry is a placeholder; when an incident is loaded, its text is
            ' overwritten with the status held in session state, so that value shows first.
            Status.Items.Add(" ")
            ' The lists are filled only while empty, so a postback whose items come back with the
            ' page's state runs no lookup. The call passes a source name, the column to return, a
            ' filter, a numeric limit and a sort, then the caller's login type, login ID and
            ' session ID; every lookup below follows this pattern.
            objTemp = CreateObject("BizClass.NET")
            rstTemp = objTemp.EAGet("Status", "Status", "EAModule='Incident'", 9999, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each rowTemp In rstTemp.Tables(0).Rows
                Status.Items.Add(rowTemp("Status").ToString)
            Next
            ' The DataSet is disposed and the object reference dropped before the next lookup
            ' creates a fresh object.
            rstTemp.Dispose()
            objTemp = Nothing
        End If

        'populate the ClosureSource dropdown
        If ClosureSource.Items.Count < 1 Then
            ' Closure sources are listed in ID order rather than alphabetically; the blank first
            ' entry later takes the incident's stored closure source.
            ClosureSource.Items.Add(" ")
            objTemp = CreateObject("BizClass.NET")
            rstTemp = objTemp.EAGet("ClosureSource", "ClosureSource", "EAModule='Incident'", 9999, "ClosureSourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each rowTemp In rstTemp.Tables(0).Rows
                ClosureSource.Items.Add(rowTemp("ClosureSource").ToString)
            Next
            rstTemp.Dispose()
            objTemp = Nothing
        End If

        'populate the RootCause dropdown
        If RootCause.Items.Count < 1 Then
            RootCause.Items.Add(" ")
            objTemp = CreateObject("BizClass.NET")
            ' As with closure sources, root causes keep their ID order, and the blank first item
            ' is reused to show the stored value.
            rstTemp = objTemp.eaget("RootCause", "RootCause", "EAModule='Incident'", 9999, "RootCauseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each rowTemp In rstTemp.Tables(0).Rows
                RootCause.Items.Add(rowTemp("RootCause").ToString)
            Next
            rstTemp.Dispose()
            objTemp = Nothing
        End If

        ' Tool tips are set only on the first load.
        If Page.IsPostBack = False Then
            LoadToolTip()
        End If

        ' Translate runs on every request, postbacks included, whenever the session language is
        ' anything other than English.
        If Session("Language") <> "English" Then
            Call Translate()
        End If


        ' Captions are looked up in application state under keys made of the language, a space,
        ' then the English phrase, e.g. "French Resolution"; the incident ID from session state is
        ' appended.
        WorklogLabel.Text = Application.Item(Session("Language") & " " & "Resolution") & " " & Application.Item(Session("Language") & " " & "for Incident") & " " & Session("RecordLockIncidentID")


        ' Cleared on every load, so no earlier value of this flag outlives a visit to this page.
        Session.Remove("WorklogTimeEntryRedirect")
        ' An incident ID of -1 signals an expired server license. Only the warning is written out,
        ' as a client-side VBScript message box, and no incident data is loaded.
        Select Case Session.Item("RecordLockIncidentID")
            Case Is = -1
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " " & "Your current server license has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Case Else
                If Page.IsPostBack = False Then
                    ' Removed first so that, when the browser sends no referrer, the previous
                    ' page's value is not kept.
                    Session.Remove("LastPage")
                    'capture who is sending the ID for the record
                    If Not Request.UrlReferrer Is Nothing Then
                        Session.Add("LastPage", Request.UrlReferrer.ToString)
                    End If
                End If


                ' The record is read only on the first load; on postbacks the controls keep their
                ' posted values instead of being refilled from the database.
                If Session("RecordLockIncidentID") Is Nothing = False And Page.IsPostBack = False Then
                    WorklogLabel.Text = Application.Item(Session("Language") & " " & "Resolution") & " " & Application.Item(Session("Language") & " " & " For Incident") & " " & Session("RecordLockIncidentID")

                    'lookup the attributes of the record being edited
                    objTemp = CreateObject("BizClass.NET")
                    ' CLng turns the session value into a number before it goes into the filter. A
                    ' non-numeric value raises an error, which goes to ErrorHandler when tracing
                    ' is off. A limit of 1 means at most one row is expected.
                    rstTemp = objTemp.EAGet("Incident", "*", "IncidentID = " & CLng(Session("RecordLockIncidentID")), 1, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    For Each rowTemp In rstTemp.Tables(0).Rows

                        ' ToString turns a database null into an empty string, so each column here
                        ' is copied as text and a null column leaves the control empty.
                        If IsDBNull(rowTemp("WorkAround").ToString) = False Then
                            WorkAround.Text = rowTemp("WorkAround").ToString
                        End If
                        If IsDBNull(rowTemp("WorkAroundDate").ToString) = False Then
                            WorkAroundDate.Text = rowTemp("WorkAroundDate").ToString
                        End If

                        If IsDBNull(rowTemp("ResolutionSummary").ToString) = False Then
                            ResolutionDescription.Text = rowTemp("ResolutionSummary").ToString
                        End If


                        If IsDBNull(rowTemp("CallDuration").ToString) = False Then
                            ProblemDuration.Text = rowTemp("CallDuration").ToString
                        End If

                        If IsDBNull(rowTemp("ResolutionDate").ToString) = False Then
                            WorklogDate.Text = rowTemp("ResolutionDate").ToString
                        End If


                        If IsDBNull(rowTemp("RootCause").ToString) = False Then
                            ' The placeholder is the first item, so the stored root cause is what
                            ' the list shows unless another item is chosen; the other root causes
                            ' remain below it.
                            RootCause.Items(0).Text = rowTemp("RootCause").ToString
                        End If

                        If IsDBNull(rowTemp("ClosureSource").ToString) = False Then
                            ClosureSource.Items(0).Text = rowTemp("ClosureSource").ToString
                        End If


                        If IsDBNull(rowTemp("KnownError").ToString) = False Then
                            KnownErrorCreated.Text = rowTemp("KnownError").ToString
                        End If

                        If IsDBNull(rowTemp("KBID").ToString) = False Then
                            KnowledgebaseEntry.Text = rowTemp("KBID").ToString
                        End If

                        If IsDBNull(rowTemp("Submitter").ToString) = False Then
                            Submitter.Text = rowTemp("Submitter").ToString
                        End If

                        If IsDBNull(rowTemp("LastModifiedDate").ToString) = False Then
                            LastModifiedDate.Text = rowTemp("LastModifiedDate").ToString
                        End If
                        If IsDBNull(rowTemp("CreateDate").ToString) = False Then
                            CreateDate.Text = rowTemp("CreateDate").ToString
                        End If
                        If IsDBNull(rowTemp("LastModifiedBy").ToString) = False Then
                            LastModifiedBy.Text = rowTemp("LastModifiedBy").ToString
                        End If

                        ' The row's own Status column is not copied. The list shows the status
                        ' held in session state, if any, and that value is also copied into
                        ' CurrentIncidentStatus.
                        If IsDBNull(rowTemp("Status").ToString) = False Then
                            'If the global status has been set, then use it. 
                            If IsNothing(Session("IncidentStatus")) = False Then
                                ' Text and value are both set, and SelectedIndex 0 makes the
                                ' session status the chosen item.
                                Status.Items(0).Text = Session("IncidentStatus")
                                Status.Items(0).Value = Session("IncidentStatus")
                                Status.SelectedIndex = 0
                                Session.Remove("CurrentIncidentStatus")
                                Session.Add("CurrentIncidentStatus", Session("IncidentStatus"))
                            End If
                        End If

                    Next
                    rstTemp.Dispose()
                    objTemp = Nothing

                    ' DeleteWorklog is enabled here, but the lock check further down, which runs
                    ' on every request, may disable it again.
                    DBID.Text = Session("RecordLockIncidentID")
                    DeleteWorklog.Enabled = True

                    'lookup the worklogs
                    objTemp = CreateObject("BizClass.NET")
                    ' Only the row count matters for this and the following lookups. When rows
                    ' exist, the button turns bold dark blue and shows the count with a singular
                    ' or plural caption: 1 row gives "1 Worklog" and 4 rows give "4 Worklogs" in
                    ' the session language. With no rows, the button keeps its markup text.
                    rstTemp = objTemp.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & CLng(Session("RecordLockIncidentID")), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        Worklogs.ForeColor = Drawing.Color.DarkBlue
                        Worklogs.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            Worklogs.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Worklog")
                        Else
                            Worklogs.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Worklogs")
                        End If

                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing

                    'lookup the attachments
                    objTemp = CreateObject("BizClass.NET")
                    ' Attachments are matched by module name and incident ID, and their count is
                    ' shown the same way as the worklogs.
                    rstTemp = objTemp.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & CLng(Session("RecordLockIncidentID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        AttachmentsButton.ForeColor = Drawing.Color.DarkBlue
                        AttachmentsButton.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            AttachmentsButton.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Attachment")
                        Else
                            AttachmentsButton.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Attachments")
                        End If
                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing

                    'lookup the approvals
                    objTemp = CreateObject("BizClass.NET")
                    ' Approvals use the same module-and-ID filter and the same singular or plural
                    ' captions.
                    rstTemp = objTemp.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & CLng(Session("RecordLockIncidentID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        Approvals.ForeColor = Drawing.Color.DarkBlue
                        Approvals.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            Approvals.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Approval")
                        Else
                            Approvals.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Approvals")
                        End If
                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing

                    'lookup the attributes
                    objTemp = CreateObject("BizClass.NET")
                    ' Attribute rows are captioned as request fields.
                    rstTemp = objTemp.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & CLng(Session("RecordLockIncidentID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        Attributes.ForeColor = Drawing.Color.DarkBlue
                        Attributes.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            Attributes.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Request Field")
                        Else
                            Attributes.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Request Fields")
                        End If
                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing


                    'lookup the impacted areas
                    objTemp = CreateObject("BizClass.NET")
                    ' Impacted areas follow the same count-and-caption pattern.
                    rstTemp = objTemp.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & CLng(Session("RecordLockIncidentID")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
                        ImpactedAreas.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            ImpactedAreas.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Impacted Area")
                        Else
                            ImpactedAreas.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Impacted Areas")
                        End If
                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing


                    'lookup the associations
                    objTemp = CreateObject("BizClass.NET")
                    ' Associations are counted from both sides: rows where this incident is the
                    ' source and rows where it is the associated record.
                    rstTemp = objTemp.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & CLng(Session("RecordLockIncidentID")) & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & CLng(Session("RecordLockIncidentID")) & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rstTemp.Tables(0).Rows.Count > 0 Then
                        Associations.ForeColor = Drawing.Color.DarkBlue
                        Associations.Font.Bold = True
                        If rstTemp.Tables(0).Rows.Count = 1 Then
                            Associations.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Association")
                        Else
                            Associations.Text = rstTemp.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " " & "Associations")
                        End If
                    End If
                    rstTemp.Dispose()
                    objTemp = Nothing
                End If
                'show the workLock ID
                If IsNothing(Session("RecordLockIncidentID")) = False And Page.IsPostBack = False Then
                    ' Repeats the ID and enable steps from above and also relabels the delete
                    ' button; this caption is not passed through the translation lookup.
                    DBID.Text = Session("RecordLockIncidentID")
                    DeleteWorklog.Enabled = True
                    DeleteWorklog.Text = "Delete Incident"
                End If
        End Select

        ' Runs on every request, after loading, so a locked incident has delete and the worklog
        ' date turned off and Clear turned on, whatever the earlier steps set.
        If IsNothing(Session("IncidentLocked")) = False Then
            If Session("IncidentLocked") = "True" Then
                DeleteWorklog.Enabled = False
                ClearWorklog.Enabled = True
                WorklogDate.Enabled = False
            End If
        End If

        ' RestoreDirtyData runs after the database values are placed, so whatever it writes to the
        ' controls replaces them.
        If Page.IsPostBack = False Then
            'reload dirty fields from postback data
            RestoreDirtyData()
        End If
' Target of On Error. Steps after the failing line are skipped, so controls keep whatever values
' they had reached; the error is shown (a redirect's thread abort is no error to show).
ErrorHandler:
        ' Execution also reaches this label by falling through after the last step; Err.Number is
        ' then zero and nothing is shown.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub


End Class
