' Builds the incident associations page: it shows counts of the current incident's related
' records, fills the selection lists, binds the association grids and, when an association is
' locked for editing, loads that association into the form. Page_Load runs in a fixed order: it
' checks the login type, fixes the current incident from the record lock, counts related records,
' fills lists that are still empty, binds the grids, then applies row highlighting and
' locked-record values. Session keys carry state between requests, including the current incident,
' grid page indexes, the highlighted row, the locked association and its order. SqlNumber turns
' every session ID used in a filter into plain digits before it goes into the filter text.
Imports System.Drawing
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error handler is set only when tracing is "False". Then a runtime error jumps to
        ' ErrorHandler and the rest of the load is skipped with no message. With any other tracing
        ' value, errors are raised as usual.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Contact and LDAP-Contact logins are sent to their console page, so they never see this
        ' page's lists or grids.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Clears any message left from an earlier request so that only errors from this request
        ' show.
        ErrorMessage.Text = ""
        'If the user presses the Back button from Modify Incident, go back to the calling parent incident that this association belongs to.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            ' Remove then Add replaces CurrentIncident with the locked incident ID, so every count
            ' below filters on the locked incident.
            Session.Remove("CurrentIncident")
            Session.Add("CurrentIncident", Session("RecordLockIncidentID"))
        End If

        'Check to see if there are any text areas in this form that need to be translated please update the language files if changes are made.
        If Session("Language") <> "English" Then
            ' Runs before the labels are built. The labels below also read their text from
            ' language-keyed Application entries.
            Translate()
        End If

        'Get all the associations for the Incident that user selects.
        If Not IsNothing(Session("CurrentIncident")) Then
            'Incident modules for associations
            'Modify Title Label
            AssociationLabel.Text = Application.Item(Session("Language") & " Associations") & " " & Application.Item(Session("Language") & " for Incident") & " " & Session("CurrentIncident")
            ' Application entries are keyed by language name plus phrase, so with "English" this
            ' reads "English Description for Incident" and adds the incident ID.
            PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description for Incident") & " " & Session("CurrentIncident")

            'Get all associated/related worklogs, attachments, approvals, request fields and impacted areas of the incident records.
            Dim MyData As Object
            ' Each block below makes a new business object, runs one EAGet, reads only the row
            ' count from table 0, then disposes the DataSet and drops the object.
            Dim MyDS As Data.DataSet

            '''''''''''''''''''''''
            'Get all worklogs
            '''''''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            ' All count queries filter on CurrentIncident, which matches the record-lock incident ID when one is held.
            MyDS = MyData.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & SqlNumber(Session("CurrentIncident")), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' A label changes only when rows exist: it turns dark blue and bold and shows the
            ' count with a singular or plural phrase. For example, 3 rows in English shows "3 "
            ' plus Application("English Worklogs"). With 0 rows the label keeps its markup text.
            ' The 999 row limit caps the number shown.
            If MyDS.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = Color.DarkBlue
                Worklogs.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing

            '''''''''''''''''''''''''''''
            'Get all attachments
            '''''''''''''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            ' Attachments, approvals, request fields and impacted areas match on EAModule =
            ' 'Incident' and EAModuleID, not on an IncidentID column.
            MyDS = MyData.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & SqlNumber(Session("CurrentIncident")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDS.Tables(0).Rows.Count > 0 Then
                Attach.ForeColor = Color.DarkBlue
                Attach.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    Attach.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attach.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing

            '''''''''''''''''''
            'Get all approvals with this record
            '''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            MyDS = MyData.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & SqlNumber(Session("CurrentIncident")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDS.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Color.DarkBlue
                Approvals.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                Else
                    Approvals.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing


            '''''''''''''''''''''''''''
            'Get all request fields
            '''''''''''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            MyDS = MyData.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & SqlNumber(Session("CurrentIncident")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDS.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
                Else
                    Attributes.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing

            '''''''''''''''''''''''''''
            'Get all Impacted Areas
            '''''''''''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            MyDS = MyData.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & SqlNumber(Session("CurrentIncident")), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDS.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Get all associations, irrespective of source or target
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            MyData = CreateObject("BizClass.NET")
            ' Counts associations in both directions: rows where the incident is the source module
            ' and rows where it is the associated module.
            MyDS = MyData.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & SqlNumber(Session("CurrentIncident")) & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & SqlNumber(Session("CurrentIncident")) & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDS.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If MyDS.Tables(0).Rows.Count = 1 Then
                    Associations.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = MyDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            MyDS.Dispose()
            MyData = Nothing
        Else
            'Incident modules for associations
            'Modify Title Label
            AssociationLabel.Text = Application.Item(Session("Language") & " Incident Associations")
        End If

        ' Tooltips load only on the first request.
        If Page.IsPostBack = False Then
            LoadTooltips()
        End If


        ' Lists are filled only while they are empty, so a postback does not add the items a
        ' second time. The leading blank item means a list starts with no module selected.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            Dim MyData As Object
            Dim MyDS As Data.DataSet
            MyData = CreateObject("BizClass.NET")
            'Get the EAModule
            MyDS = MyData.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim MyRow As Data.DataRow
            For Each MyRow In MyDS.Tables(0).Rows
                EAModule.Items.Add(MyRow.Item("EAModule").ToString)
                AssociatedEAModule.Items.Add(MyRow.Item("EAModule").ToString)
            Next
            MyDS.Dispose()
            MyData = Nothing
        End If


        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")
            Dim MyData As Object
            Dim MyDS As Data.DataSet
            MyData = CreateObject("BizClass.NET")
            'Get each link value for the associations.
            MyDS = MyData.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Incident' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Incident' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim MyRow As Data.DataRow
            For Each MyRow In MyDS.Tables(0).Rows
                AssociationType.Items.Add(MyRow.Item("C1").ToString)
                ' Items.Add sets both text and value to C1, so the new last item's value is then
                ' overwritten with C2.
                AssociationType.Items(AssociationType.Items.Count - 1).Text = MyRow.Item("C1").ToString
                AssociationType.Items(AssociationType.Items.Count - 1).Value = MyRow.Item("C2").ToString
            Next
            MyDS.Dispose()
            MyData = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Dim MyData As Object
            Dim MyDS As Data.DataSet
            MyData = CreateObject("BizClass.NET")
            'Get the Status values
            MyDS = MyData.EAGet("Status", "Status", "EAModule = 'Association'", 100, "Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim MyRow As Data.DataRow
            For Each MyRow In MyDS.Tables(0).Rows
                Status.Items.Add(MyRow.Item("Status").ToString)
            Next
            MyDS.Dispose()
            MyData = Nothing
        End If

        'Set the datagrid page index when page was posted back from the datagrid
        If Not IsNothing(Session("IncidentAssociationsPageIndex")) Then DataGrid1.CurrentPageIndex = Session("IncidentAssociationsPageIndex")
        '************************
        'Call the grid bind method
        '************************
        Call BindData()

        'Highlight the selected datagrid row
        If Not IsNothing(Session("HighlightedIncidentAssociationID")) AndAlso CInt(Session("HighlightedIncidentAssociationID")) < DataGrid1.Items.Count Then
            ' The stored value is a row index on the current page. The check above skips
            ' highlighting when that index is not below the number of rows bound, for example a
            ' stored 3 on a page with only 2 rows.
            DataGrid1.SelectedIndex = Session("HighlightedIncidentAssociationID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        'Check to see if someone else is modifying this Incident Association
        If Not IsNothing(Session("RecordLockIncidentAssociationID")) And Page.IsPostBack = False Then
            Dim MyData As Object
            Dim MyDS As Data.DataSet
            MyData = CreateObject("BizClass.NET")
            'Get all the info of the Association you want to modify.
            MyDS = MyData.EAGet("Association", "*", "AssociationID =" & SqlNumber(Session("RecordLockIncidentAssociationID")), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim MyRow As Data.DataRow
            For Each MyRow In MyDS.Tables(0).Rows
                ' The order tells which side of the association the current incident is on.
                ' "Primary" and the other branch read opposite columns, so the associated ID,
                ' descriptions and type come from the other side's columns in each case.
                If Session("IncidentAssociationOrder") = "Primary" Then
                    If Not IsDBNull(MyRow.Item("AssociatedEAModuleID").ToString) Then
                        AssociatedID.Text = MyRow.Item("AssociatedEAModuleID").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("EAModule").ToString) Then
                        AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(MyRow.Item("EAModule").ToString))
                    End If
                    If Not IsDBNull(MyRow.Item("PrimaryDescription").ToString) Then
                        AssociatedDescription.Text = MyRow.Item("PrimaryDescription").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("Description").ToString) Then
                        Description.Text = MyRow.Item("Description").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("SecondaryDescription").ToString) Then
                        PrimaryDescription.Text = MyRow.Item("SecondaryDescription").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("EAModuleID").ToString) Then
                        EAModuleID.Text = MyRow.Item("EAModuleID").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("PrimaryAssociationType").ToString) Then
                        ' The type is chosen by display text, and the union above gives both
                        ' directions as text. If no item has that text, IndexOf returns -1 and no
                        ' type is selected.
                        AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(MyRow.Item("PrimaryAssociationType").ToString))
                    End If
                    If Not IsDBNull(MyRow.Item("Status").ToString) Then
                        Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(MyRow.Item("Status").ToString))
                    End If
                Else
                    If Not IsDBNull(MyRow.Item("EAModuleID").ToString) Then
                        AssociatedID.Text = MyRow.Item("EAModuleID").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("AssociatedEAModule").ToString) Then
                        AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(MyRow.Item("AssociatedEAModule").ToString))
                    End If
                    If Not IsDBNull(MyRow.Item("SecondaryDescription").ToString) Then
                        AssociatedDescription.Text = MyRow.Item("SecondaryDescription").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("Description").ToString) Then
                        Description.Text = MyRow.Item("Description").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("PrimaryDescription").ToString) Then
                        PrimaryDescription.Text = MyRow.Item("PrimaryDescription").ToString
                    End If
                    ' In this order the module ID box shows the associated ID.
                    If Not IsDBNull(MyRow.Item("AssociatedEAModuleID").ToString) Then
                        EAModuleID.Text = MyRow.Item("AssociatedEAModuleID").ToString
                    End If
                    If Not IsDBNull(MyRow.Item("SecondaryAssociationType").ToString) Then
                        ' In the secondary order the type shown is the secondary one, which
                        ' matches the reversed union item whose text is that type.
                        AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(MyRow.Item("SecondaryAssociationType").ToString))

                    End If
                    If Not IsDBNull(MyRow.Item("Status").ToString) Then
                        Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(MyRow.Item("Status").ToString))
                    End If
                End If
            Next
            MyDS.Dispose()
            MyData = Nothing


            'Change the Add Association button to Modify Association
            AssociationDBID.Text = Session("RecordLockIncidentAssociationID")
            ' With a record locked, the add and delete buttons get their modify and delete
            ' captions from the language-keyed Application entries.
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")

            ' The Yes and No controls and the module ID and associated module inputs are disabled,
            ' so editing a locked association cannot change which records it links.
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False
        End If


        '***************************
        'Rebind the datagrid after the selection updates from a postback from the dropdown
        '***************************
        If Page.IsPostBack Then
            'Set the DataGrids page index when page was posted back from the Datagrids
            If Not IsNothing(Session("IncidentAssociationsDatagrid2PageIndex")) Then Datagrid2.CurrentPageIndex = Session("IncidentAssociationsDatagrid2PageIndex")
            ' The second grid is bound only on postbacks, after its stored page index is restored.
            Call BindData2()
        End If

        '************************
        'Restore dirty data when "Show My Incident(s)" is selected in SelectSearch.vb
        '************************
        If Page.IsPostBack = False Then
            ' Runs last and only on the first request, after the locked association, if any, has
            ' been loaded into the form.
            Call RestoreDirtyData()
        End If

' Target of On Error GoTo. Reaching it by error ends the load silently, leaving whatever was set
' before the error.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing. Otherwise CLng converts the value and it is written with invariant
    ''' culture, so the filter gets plain digits, for example "42". A value that CLng cannot convert
    ''' raises an error, which Page_Load's handler catches when it is active.
    ''' </summary>
    Private Function SqlNumber(ByVal value As Object) As String
        If IsNothing(value) Then Return ""
        Return CLng(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
