Imports System
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.Reporting.WebForms
Partial Class ProjectAssociations
	Inherits System.Web.UI.Page

	
    ''' <summary>
    ''' Handles the Search button by checking that a module is picked, joining the typed advanced
    ''' criteria with any presaved criterion into one SQL where clause, and validating it. The
    ''' result is stored under ProjectAssociationSearchCriteria for BindData2 to read. The grid's
    ''' page index is reset in session first, so BindData2 opens the results on page one. After a
    ''' successful search it clears the highlight and lock session keys, resets the association form
    ''' controls and calls BindData.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click

        ' When session Tracing is "False", any runtime error jumps to ErrorHandler and the handler
        ' ends quietly; otherwise errors are raised to the page.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim strEAModule As String
        Dim Validate As Boolean = True
        Dim bizObject As Object

        ' Reset Page Index and session var to first page before performing search
        Session.Remove("ProjectAssociationsDatagrid2PageIndex")
        ' BindData2 copies this session value into Datagrid2.CurrentPageIndex, so the session
        ' value and the grid must be reset together.
        Session.Add("ProjectAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        ' With no module chosen, nothing is stored or bound; only a localized message box script
        ' is written.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Validate Advanced Search
        Dim SearchCriteria1 As String
        Dim PresavedSearchCriteria As String
        strEAModule = EAModule.SelectedItem.Text
        SearchCriteria1 = ""

        ' Example: typed Status='Open' and presaved Priority=1 give (Status='Open') And
        ' (Priority=1); with nothing typed the result is 1=1 And (Priority=1).
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                If Not Trim(SearchCriteria.Text) = "" Then
                    PresavedSearchCriteria = "(" & SearchCriteria.Text & ")"
                Else
                    PresavedSearchCriteria = "1=1"
                End If
                If Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                    If Len(PresavedSearchCriteria) > 0 Then
                        PresavedSearchCriteria = PresavedSearchCriteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        PresavedSearchCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        ' This branch runs only when no presaved criterion was joined above, so the typed text is
        ' used as is, without parentheses.
        If Not Trim(SearchCriteria.Text) = "" And PresavedSearchCriteria = "" Then
            If Len(PresavedSearchCriteria) > 0 Then
                PresavedSearchCriteria = PresavedSearchCriteria & " And (" & SearchCriteria.Text & ")"
            Else
                PresavedSearchCriteria = SearchCriteria.Text
            End If
        End If
        SearchCriteria1 = PresavedSearchCriteria

        ' An empty criterion becomes 1=1, which matches every row, and validation is skipped.
        If SearchCriteria1 = "" Then
            SearchCriteria1 = "1=1"
            Session.Remove("ProjectAssociationSearchCriteria")
            Session.Add("ProjectAssociationSearchCriteria", "1=1")

            Validate = True
        Else
            bizObject = CreateObject("EasyAccess.biz")
            ' AndAlso means the business object's CheckCriteria runs only after IsPlainCriteria
            ' accepts the text.
            Validate = IsPlainCriteria(SearchCriteria1) AndAlso bizObject.CheckCriteria(strEAModule, SearchCriteria1, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

            If Not Validate Then
                Session.Remove("ProjectAssociationSearchCriteria")
                ' 1=2 matches no row; BindData2 tests for this prefix to leave the record count
                ' label blank rather than report that nothing matched.
                Session.Add("ProjectAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Critieria is invalid. Please use valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                Session.Remove("ProjectAssociationSearchCriteria")
                Session.Add("ProjectAssociationSearchCriteria", SearchCriteria1)
            End If

        End If

        ' Validate is True on every path that reaches here, since a failed check exits above.
        If Validate Then
            ' BindData2 also needs the ProjectAssociationSearchEAModule session key, which this
            ' handler does not set; without that key BindData2 blanks its labels and returns.
            BindData2()
        End If

        ' Cleanup Session Variables
        Session.Remove("HighlightedProjectAssociationID")
        Session.Remove("RecordLockProjectAssociationID")
        ' BindData2 uses this key to reselect a grid row, so removing it keeps an old row from
        ' being highlighted in the new results.
        Session.Remove("ProjectHighlightedModuleAssociationID")

        ' Cleanup TextBoxes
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

        ' BindData runs last, after the form controls have been reset.
        BindData()
ErrorHandler:
    End Sub
	
End Class
