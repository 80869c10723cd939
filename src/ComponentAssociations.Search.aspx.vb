Imports System.Data.SqlClient
Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' When Session Tracing is the string "False", any runtime error jumps to exit_line and the
        ' handler ends silently. With any other value, errors surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo exit_line
        End If
        Dim strModuleName As String
        Dim objZero As Object
        Dim boolIsSearchCriteriaValid As Boolean = True
        Dim strGeneratedSearchCriteria As String

        ' A new search always starts on the first page. BindData2 restores this session value into
        ' Datagrid2 after binding, and the grid's own index is zeroed so that the bind reads page
        ' 0.
        Session.Remove("ComponentAssociationsDatagrid2PageIndex")
        Session.Add("ComponentAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Message text is looked up in Application state under the session language, a space
            ' and the English text. It is then wrapped in a client-side VBScript MsgBox titled
            ' from Session MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Module to Search on.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strModuleName = EAModule.SelectedItem.Text

        '########################## Start Building Search Criteria  ##########################################"
        strGeneratedSearchCriteria = ""

        ' Combines the typed criteria with the chosen pre-saved criteria. With both present,
        ' "Status='Open'" and "X" give "(Status='Open') And (X)". With only a pre-saved item the
        ' result is "1=1 And (X)".
        If Not (IsNothing(PreSavedCriteria.SelectedItem)) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria.Text) <> "" Then
                    strGeneratedSearchCriteria = "(" + SearchCriteria.Text + ")"
                Else
                    strGeneratedSearchCriteria = "1=1"
                End If
                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(strGeneratedSearchCriteria) > 0 Then
                        strGeneratedSearchCriteria = strGeneratedSearchCriteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        strGeneratedSearchCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If


        ' This is reached with typed text only when no pre-saved item was used, so the typed
        ' criteria are kept as written, without parentheses.
        If Trim(SearchCriteria.Text) <> "" And strGeneratedSearchCriteria = "" Then
            If Len(strGeneratedSearchCriteria) > 0 Then
                strGeneratedSearchCriteria = strGeneratedSearchCriteria & " And (" & SearchCriteria.Text + ")"
            Else
                strGeneratedSearchCriteria = SearchCriteria.Text
            End If
        End If


        ' An empty result means no filter. "1=1" is stored so that BindData2 returns every row up
        ' to the row limit.
        If strGeneratedSearchCriteria = "" Then
            strGeneratedSearchCriteria = "1=1"
            Session.Remove("ComponentAssociationSearchCriteria")
            Session.Add("ComponentAssociationSearchCriteria", "1=1")
            boolIsSearchCriteriaValid = True
        Else
            objZero = CreateObject("EasyAccess.biz")
            ' AndAlso skips the EasyAccess.biz CheckCriteria call whenever IsPlainCriteria returns
            ' False. CheckCriteria also receives the module, login type, login ID and session ID.
            boolIsSearchCriteriaValid = IsPlainCriteria(strGeneratedSearchCriteria) AndAlso objZero.CheckCriteria(strModuleName, strGeneratedSearchCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            objZero = Nothing
            If boolIsSearchCriteriaValid = False Then
                Session.Remove("ComponentAssociationSearchCriteria")
                ' On rejection "1=2" is stored. BindData2 treats a stored criteria beginning with
                ' "1=2" as no search and leaves its count label blank.
                Session.Add("ComponentAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Session.Remove("ComponentAssociationSearchCriteria")
            Session.Add("ComponentAssociationSearchCriteria", strGeneratedSearchCriteria)
        End If
        '########################## End Building Search Criteria  ############################################################"


        If boolIsSearchCriteriaValid = True Then
            ' BindData2 reads the criteria stored above together with the module kept under
            ' ComponentAssociationSearchEAModule.
            BindData2()
        End If
        ' Drops the selected association and its record lock so that the edit form below starts
        ' with nothing selected.
        Session.Remove("HighlightedComponentAssociationID")
        Session.Remove("RecordLockComponentAssociationID")
        Session.Remove("ComponentHighlightedModuleAssociationID")

        ' Returns the association edit form to its blank state: fields are cleared, lists go to
        ' their first entry, the Yes/No confirmation is disabled and the module fields are locked.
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


        BindData()
exit_line:
    End Sub

End Class
