Imports System
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Globalization.DateTimeFormatInfo
Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

#Region "Variables"
#End Region

#Region "Search"

    ''' <summary>
    ''' Builds a Where clause from the typed criteria and any chosen saved criterion, validates it,
    ''' and stores it in Session("IncidentAssociationSearchCriteria") for BindData2. It then clears
    ''' the current association selection and form fields and calls BindData2 and BindData.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo BizASPError
        End If
        Dim ModuleName, SearchCriteria2 As String
        Dim success As Boolean = True
        ' Resetting the stored page index and the grid's page to 0 makes a new search open on its
        ' first page; BindData2 reads the session copy before binding.
        Session.Remove("IncidentAssociationsDatagrid2PageIndex")
        Session.Add("IncidentAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0
        If trim(Me.EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ModuleName = Me.EAModule.SelectedItem.Text
        SearchCriteria2 = ""

        ' With a saved criterion chosen, the typed text and the saved text are each parenthesized
        ' and joined with And. E.g. typed Status='Open' and saved Priority=1 give (Status='Open')
        ' And (Priority=1), and an empty box gives 1=1 And (Priority=1).
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If (trim(PreSavedCriteria.SelectedItem.Text) = "") = False Then
                'bind with the precriteria and the searchcriteria
                If trim(SearchCriteria.Text) = "" Then
                    SearchCriteria2 = "1=1"
                Else
                    SearchCriteria2 = "(" & SearchCriteria.Text & ")"
                End If
                If (trim(PreSavedCriteria.SelectedItem.Text) = "") = False Then
                    If Len(SearchCriteria2) > 0 Then
                        SearchCriteria2 = SearchCriteria2 + " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        SearchCriteria2 = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        ' SearchCriteria2 is still empty here only when no saved criterion applied, and then the
        ' typed text is used as it stands.
        If (trim(Me.SearchCriteria.Text) = "") = False And SearchCriteria2 = "" Then
            If Len(SearchCriteria2) > 0 Then
                SearchCriteria2 = SearchCriteria2 + " And (" & Me.SearchCriteria.Text & ")"
            Else
                SearchCriteria2 = Me.SearchCriteria.Text
            End If
        End If
        ' An empty result is stored as 1=1, which matches every row.
        If SearchCriteria2 = "" Then
            SearchCriteria2 = "1=1"
            Session.Remove("IncidentAssociationSearchCriteria")
            Session.Add("IncidentAssociationSearchCriteria", "1=1")
            success = True
        Else
            Dim objBiz As Object
            objBiz = CreateObject("BizClass.NET")
            success = IsPlainCriteria(SearchCriteria2) AndAlso objBiz.CheckCriteria(ModuleName, SearchCriteria2, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing
            If success = False Then
                Session.Remove("IncidentAssociationSearchCriteria")
                ' Storing 1=2 after a failed check means later binds match no rows, and BindData2
                ' leaves the count label blank instead of showing No Search Results when the
                ' stored clause starts with 1=2.
                Session.Add("IncidentAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                Session.Remove("IncidentAssociationSearchCriteria")
                Session.Add("IncidentAssociationSearchCriteria", SearchCriteria2)
            End If
        End If

        If success = True Then
            BindData2()
        End If
        ' Clearing these keys drops any highlighted or locked association from the previous
        ' results; BindData2 applies no highlight while IncidentHighlightedModuleAssociationID is
        ' absent.
        Session.Remove("HighlightedIncidentAssociationID")
        Session.Remove("RecordLockIncidentAssociationID")
        Session.Remove("IncidentHighlightedModuleAssociationID")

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
' The normal path also falls through to this label after BindData, so the message appears only
' when Err.Number is nonzero.
BizASPError:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The search could not be completed."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub
#End Region

End Class
