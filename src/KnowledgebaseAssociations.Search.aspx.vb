Imports System.Data.SqlClient
Imports System.Web.UI

Partial Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' TheEnd ends the sub with no message, so with tracing off an error stops the search
        ' silently.
        If Session("Tracing") = "False" Then On Error GoTo TheEnd

        Dim [Module] As String
        Dim whereClause As String
        Dim oGet As Object
        Dim GoAhead As Boolean
        GoAhead = True

        ' The page index is reset in both the session and the grid so a new search opens at its
        ' first page. BindData2 reads the session value.
        Session.Remove("KnowledgebaseAssociationsDatagrid2PageIndex")
        Session.Add("KnowledgebaseAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        [Module] = EAModule.SelectedItem.Text
        whereClause = ""

        ' A chosen saved criteria is ANDed with the typed text, and 1=1 stands in when nothing is
        ' typed. With typed A and saved B the clause is (A) And (B); with only B it is 1=1 And
        ' (B).
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then

                If Trim(SearchCriteria.Text) <> "" Then
                    whereClause = "(" & SearchCriteria.Text & ")"
                Else
                    whereClause = "1=1"
                End If

                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(whereClause) > 0 Then
                        whereClause = whereClause & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        whereClause = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If

        ' This applies only when no saved criteria was used, and then the typed text is taken as
        ' it is, without parentheses.
        If Trim(SearchCriteria.Text) <> "" And whereClause = "" Then
            If Len(whereClause) > 0 Then
                whereClause = whereClause & " And (" & SearchCriteria.Text & ")"
            Else
                whereClause = SearchCriteria.Text
            End If
        End If

        ' With no criteria at all, 1=1 is stored without a check and matches every row.
        If whereClause = "" Then
            whereClause = "1=1"
            Session.Remove("KnowledgeBaseAssociationSearchCriteria")
            Session.Add("KnowledgeBaseAssociationSearchCriteria", "1=1")
            GoAhead = True
        Else
            oGet = CreateObject("EasyAccess.biz")
            ' CheckCriteria runs only when IsPlainCriteria returns True.
            GoAhead = IsPlainCriteria(whereClause) AndAlso oGet.CheckCriteria([Module], whereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oGet = Nothing

            If GoAhead = False Then
                Session.Remove("KnowledgeBaseAssociationSearchCriteria")
                ' Storing 1=2 makes BindData2 find no rows, and its leading "1=2" keeps the No
                ' Search Results label blank.
                Session.Add("KnowledgeBaseAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                Session.Remove("KnowledgeBaseAssociationSearchCriteria")
                Session.Add("KnowledgeBaseAssociationSearchCriteria", whereClause)
            End If
        End If
        If GoAhead = True Then
            BindData2()
        End If
        ' Clearing the highlight and lock keys and the detail fields keeps a record from the
        ' previous results from staying selected.
        Session.Remove("HighlightedKnowledgeBaseAssociationID")
        Session.Remove("RecordLockKnowledgeBaseAssociationID")
        Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")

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

        ' EAModuleID and AssociatedEAModule are disabled after every search that passes
        ' validation.
        EAModuleID.Enabled = False
        AssociatedEAModule.Enabled = False

        BindData()
TheEnd:
    End Sub

End Class
