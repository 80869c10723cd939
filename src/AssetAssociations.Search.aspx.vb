Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the search filter from the typed and saved criteria, then stores it in session and
    ''' rebinds the results grid. It then clears the edit form and highlight state and rebinds the
    ''' main grid.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        Dim sModule As String
        Dim bIsValid As Boolean = True
        ' The results grid goes back to page 0, both in session and on the control. This way both
        ' this bind and the Page_Load bind on later postbacks start at the first page.
        Session.Remove("AssetAssociationsDatagrid2PageIndex")
        Session.Add("AssetAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0
        Dim oBiz As Object
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Module to Search on.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        sModule = EAModule.SelectedItem.Text
        Dim PreSavedSearch As String = ""

        ' Worked cases: typed A with saved B gives "(A) And (B)", and saved B alone gives "1=1 And
        ' (B)". Typed A alone is handled by the next block and gives "A". With neither, the filter
        ' becomes "1=1".
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria.Text) <> "" Then
                    PreSavedSearch = "(" & SearchCriteria.Text & ")"
                Else
                    PreSavedSearch = "1=1"
                End If
                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(PreSavedSearch) > 0 Then
                        PreSavedSearch = PreSavedSearch & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        PreSavedSearch = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        If Trim(SearchCriteria.Text) <> "" And PreSavedSearch = "" Then
            If Len(PreSavedSearch) > 0 Then
                PreSavedSearch = PreSavedSearch & " And (" & SearchCriteria.Text & ")"
            Else
                PreSavedSearch = SearchCriteria.Text
            End If
        End If

        ' An empty filter is stored as "1=1", which matches every row.
        If PreSavedSearch = "" Then
            PreSavedSearch = "1=1"
            Session.Remove("AssetAssociationSearchCriteria")
            Session.Add("AssetAssociationSearchCriteria", "1=1")
            bIsValid = True
        Else
            oBiz = CreateObject("EasyAccess.biz")
            ' AndAlso skips CheckCriteria when IsPlainCriteria has already rejected the filter.
            bIsValid = IsPlainCriteria(PreSavedSearch) AndAlso oBiz.CheckCriteria(sModule, PreSavedSearch, Session("LoginType"), Session("LoginID"), Session.SessionID)

            oBiz = Nothing
            If bIsValid = False Then
                Session.Remove("AssetAssociationSearchCriteria")
                ' An invalid filter is stored as "1=2", which matches no rows, so any later bind
                ' that uses this session value shows nothing until a valid search runs.
                Session.Add("AssetAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Advanced Search Criteria is invalid. Must be valid SQL syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                Session.Remove("AssetAssociationSearchCriteria")
                Session.Add("AssetAssociationSearchCriteria", PreSavedSearch)
            End If
        End If

        If bIsValid Then
            BindData2()
        End If
        ' Clears the highlight and record keys and resets the form to add mode. Without this,
        ' Page_Load on the next request would reload or highlight the old association.
        Session.Remove("HighlightedAssetAssociationID")
        Session.Remove("RecordLockAssetAssociationID")
        Session.Remove("AssetHighlightedModuleAssociationID")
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
Exit_Handler:
        Exit Sub

' A trapped error is passed to HandleErr with this handler's name, then Resume leaves through
' Exit_Handler.
Err_Handler:
        HandleErr(Err.Description, "AssetAssociations_Search_Click")
        Resume Exit_Handler
    End Sub

End Class
