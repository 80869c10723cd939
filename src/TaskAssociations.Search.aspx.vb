Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class TaskAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the association search's WHERE text from the pre-saved criteria list and the
    ''' free-text box, and checks it. It stores the result in
    ''' Session("TaskAssociationSearchCriteria") for BindData2 to read, then resets the association
    ''' entry form and rebinds with BindData.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click

        'Trace error routine
        If Session.Item("Tracing") = "False" Then
            ' When Tracing holds any value other than "False", runtime errors are not caught here
            ' and surface normally.
            On Error GoTo DisplayErrorMsg
        End If

        Dim EASearch, Criteria As String
        Dim Valid As Boolean = True

        '-------------------------
        ' Set Session variables and UI
        '-------------------------
        Session.Remove("TaskAssociationsDatagrid2PageIndex")
        ' A new search always starts on the first page; BindData2 copies this session value back
        ' onto Datagrid2 after it binds.
        Session.Add("TaskAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        '-------------------------
        ' Check Search Criteria and EA Module
        '-------------------------
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' An EA module MUST be specified on the Tasks Modules main screen
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Leaving here keeps whatever criteria an earlier search stored in the session.
            Exit Sub
        Else
            EASearch = EAModule.SelectedItem.Text
        End If

        Criteria = ""
        ' With a pre-saved choice, free text "Status='Open'" and choice "Priority=1" give
        ' "(Status='Open') And (Priority=1)". With no free text the choice gives "1=1 And
        ' (Priority=1)".
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria.Text) <> "" Then
                    Criteria = "(" + SearchCriteria.Text + ")"
                Else
                    Criteria = "1=1"
                End If
                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(Criteria) > 0 Then
                        Criteria = Criteria + " And (" + PreSavedCriteria.SelectedItem.Text + ")"
                    Else
                        Criteria = "(" + PreSavedCriteria.SelectedItem.Text + ")"
                    End If
                End If
            End If
        End If
        ' Reached with text only when no pre-saved choice produced criteria, so the free text is
        ' used as typed, without parentheses.
        If Trim(SearchCriteria.Text) <> "" And Criteria = "" Then
            If Len(Criteria) > 0 Then
                Criteria = Criteria + " And (" + SearchCriteria.Text + ")"
            Else
                Criteria = SearchCriteria.Text
            End If
        End If
        ' Blank criteria match every row and skip validation entirely.
        If Criteria = "" Then
            Criteria = "1=1"
            ' Set Session variable to hold records from db
            Session.Remove("TaskAssociationSearchCriteria")
            Session.Add("TaskAssociationSearchCriteria", "1=1")
            Valid = True
        Else
            Dim oValid As Object = CreateObject("EasyAccess.biz")
            ' Both checks must accept the text; AndAlso skips the business-object call when
            ' IsPlainCriteria rejects it.
            Valid = IsPlainCriteria(Criteria) AndAlso oValid.CheckCriteria(EASearch, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oValid = Nothing
            If Valid = False Then
                ' Set Session variable to hold records from db
                Session.Remove("TaskAssociationSearchCriteria")
                ' "1=2" matches no rows, so later binds of this grid show nothing until a valid
                ' search is run.
                Session.Add("TaskAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please specify SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                ' Set Session variable to hold records from db
                Session.Remove("TaskAssociationSearchCriteria")
                Session.Add("TaskAssociationSearchCriteria", Criteria)
            End If
        End If

        '-------------------------
        ' Criteria is valid or blank
        ' Search for data to bind
        '-------------------------
        If Valid = True Then
            'Databind the associations
            Call BindData2()
        End If
        ' These are cleared after the bind, so later binds start with no highlighted or locked row
        ' from the previous result set.
        Session.Remove("HighlightedTaskAssociationID")
        Session.Remove("RecordLockTaskAssociationID")
        Session.Remove("TaskHighlightedModuleAssociationID")

        '-------------------------
        ' Reset the Association form
        '-------------------------
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        AddAssociation.Text = Application.Item(Session("Language") & " Add Association")
        EAModuleID.Enabled = False
        AssociatedEAModule.Enabled = False
        Call BindData()
        Exit Sub

DisplayErrorMsg:
        ' Double quotes become apostrophes and line breaks become spaces so the error text cannot
        ' end or split the VBScript string literal in the emitted MsgBox.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
