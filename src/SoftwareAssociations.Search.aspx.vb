Imports System.Web.UI.WebControls

Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim ModuleName As String
        Dim alpha_flag As Boolean = True
        Session.Remove("SoftwareAssociationsDatagrid2PageIndex")
        Session.Add("SoftwareAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        Dim bizObject As Object
        Dim Criteria As String

        'Check if ModuleCombobox.SelectedItem.Text  = "" in order to build the error message.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Module to Search on.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ModuleName = EAModule.SelectedItem.Text
        End If

        Criteria = ""

        'First make sure that a "pre-save search" was selected, if so the pre-defined conditions will be the start of the search criteria.
        '===========================================================================================================================================
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                'First check if any search criteria were entered. If so, this will be the start of the criteria and join the appropriate "pre-save search".
                If Not Trim(SearchCriteria.Text) = "" Then
                    Criteria = "(" & SearchCriteria.Text & ")"
                Else
                    Criteria = "1=1"
                End If
                'Then check if a pre-defined condition was selected.
                If Not (Trim(PreSavedCriteria.SelectedItem.Text) = "") Then
                    If Len(Criteria) > 0 Then
                        Criteria = Criteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        Criteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
            'First, check if any search criteria were entered. If not, keep going. If yes, check if there were pre-defined conditions before adding it to the search criteria.
        End If

        If Not Trim(SearchCriteria.Text) = "" And Criteria = "" Then
            If Len(Criteria) > 0 Then
                Criteria = Criteria & " And (" & SearchCriteria.Text & ")"
            Else
                Criteria = SearchCriteria.Text
            End If
        End If

        'Get an object to execute this function.
        'If Criteria = "" then the user did not enter any criteria but clicked the Search button. In this case return all the records
        ' as if no criteria were entered by doing a Search "1=1" else check if what the user entered is correct.
        '========================================================================================================================================
        If Criteria = "" Then
            Criteria = "1=1"
            Session.Remove("SoftwareAssociationSearchCriteria")
            Session.Add("SoftwareAssociationSearchCriteria", "1=1")
            alpha_flag = True
        Else

            bizObject = CreateObject("EasyAccess.biz")
            'Check if the criteria is well formed and has the correct syntax.
            alpha_flag = IsPlainCriteria(Criteria) AndAlso bizObject.CheckCriteria(ModuleName, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If alpha_flag = False Then
                Session.Remove("SoftwareAssociationSearchCriteria")
                Session.Add("SoftwareAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                Session.Remove("SoftwareAssociationSearchCriteria")
                Session.Add("SoftwareAssociationSearchCriteria", Criteria)
            End If
        End If

        If alpha_flag = True Then
            BindData2()
        End If

        Session.Remove("HighlightedSoftwareAssociationID")
        Session.Remove("RecordLockSoftwareAssociationID")
        Session.Remove("SoftwareHighlightedModuleAssociationID")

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
L0:
    End Sub
End Class
