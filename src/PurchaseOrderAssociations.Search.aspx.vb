Partial Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the WHERE text from the free-form box and the saved preset, validates it, and stores
    ''' the result under PurchaseOrderAssociationSearchCriteria for BindData2 to read. It then
    ''' resets the association form. When Tracing is "False", errors jump to ErrorHandler; otherwise
    ''' they propagate to the caller.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim EAModuleName As String
        Dim AdvancedSearch As Object
        Dim ErrorFound As Boolean
        Dim FinalSearchCriteria As String

        ' Despite the name, ErrorFound ends up True when the criteria are accepted and False when
        ' they are rejected.
        ErrorFound = True
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Each message is looked up in Application state under the session language followed
            ' by the English text. It is sent to the browser as a client-side VBScript MsgBox
            ' block placed in ErrorMessage.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            EAModuleName = EAModule.SelectedItem.Text
        End If

        FinalSearchCriteria = ""
        ' The IsNothing guard covers a list with no selection. With both texts set the result
        ' reads like "(Status='Open') And (Supplier='X')". With only a preset it becomes "1=1 And
        ' (Supplier='X')".
        If IsNothing(PreSavedCriteria.SelectedItem) = False Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria.Text) <> "" Then
                    FinalSearchCriteria = "(" & SearchCriteria.Text & ")"
                Else
                    FinalSearchCriteria = "1=1"
                End If
                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(FinalSearchCriteria) > 0 Then
                        FinalSearchCriteria = FinalSearchCriteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        FinalSearchCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If

        ' This branch fills in text only when no preset was applied, and the box's text is then
        ' used exactly as typed, without parentheses.
        If Trim(SearchCriteria.Text) <> "" And FinalSearchCriteria = "" Then
            If Len(FinalSearchCriteria) > 0 Then
                FinalSearchCriteria = FinalSearchCriteria & " And (" & SearchCriteria.Text & ")"
            Else
                FinalSearchCriteria = SearchCriteria.Text
            End If
        End If

        ' Empty criteria are stored as "1=1", which matches every row, and they skip validation.
        If FinalSearchCriteria = "" Then
            FinalSearchCriteria = "1=1"
            Session.Remove("PurchaseOrderAssociationSearchCriteria")
            Session.Add("PurchaseOrderAssociationSearchCriteria", "1=1")
            ErrorFound = True
        Else
            AdvancedSearch = CreateObject("EasyAccess.biz")
            ' Both IsPlainCriteria and the component's CheckCriteria must return True. AndAlso
            ' skips CheckCriteria when the first check fails.
            ErrorFound = IsPlainCriteria(FinalSearchCriteria) AndAlso AdvancedSearch.CheckCriteria(EAModuleName, FinalSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            AdvancedSearch = Nothing
            If ErrorFound = False Then
                Session.Remove("PurchaseOrderAssociationSearchCriteria")
                ' Storing "1=2", which matches nothing, makes BindData2 show an empty grid without
                ' its "no records found" text.
                Session.Add("PurchaseOrderAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Advanced Search Criteria is invalid. Must be valid SQL syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                Session.Remove("PurchaseOrderAssociationSearchCriteria")
                Session.Add("PurchaseOrderAssociationSearchCriteria", FinalSearchCriteria)
            End If
        End If

        ' Every path that reaches this point has ErrorFound True, because the rejection branch
        ' exits, so the results grid is rebound after every accepted search.
        If ErrorFound = True Then
            BindData2()
        End If

        ' Clears the stored row highlight and record lock so the reset form below refers to no
        ' existing association.
        Session.Remove("HighlightedPurchaseOrderAssociationID")
        Session.Remove("RecordLockPurchaseOrderAssociationID")
        Session.Remove("PurchaseOrderHighlightedModuleAssociationID")

        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        AddAssociation.Text = Application(Session("Language") & " Add Association")
        EAModuleID.Enabled = False
        AssociatedEAModule.Enabled = False
        BindData()
        ' Exit Sub keeps the normal path from running into ErrorHandler.
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" An error occurred while searching. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
