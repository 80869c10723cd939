Imports System.Data.SqlClient
Imports System.Web.UI.Page
Imports System.configuration.ConfigurationSettings
Partial Public Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the search condition from the typed criterion and the chosen saved criterion,
    ''' validates it, and stores the outcome in Session("ProblemAssociationSearchCriteria") for
    ''' BindData2. It then resets the association edit fields and rebinds both grids. Errors here
    ''' are shown to the user through CheckError rather than ending silently.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo CheckError
        End If

        Dim vModuleName As String
        Dim vErrorFlag As Boolean = True
        Dim vSearchCriteria As String
        ' A new search always starts on the first page. BindData2 reads this session value back
        ' into CurrentPageIndex before binding.
        Session.Remove("ProblemAssociationsDatagrid2PageIndex")
        Session.Add("ProblemAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Application holds messages keyed by the language name followed by the English
            ' phrase.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & _
         " Please select a Module to Search on.") & _
         " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            vModuleName = EAModule.SelectedItem.Text
        End If
        vSearchCriteria = ""
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Trim(SearchCriteria.Text) <> "" Then
                    ' With a saved criterion chosen, both parts are joined with And, each in
                    ' parentheses. Typed "Status='Open'" and saved "Priority=1" give
                    ' "(Status='Open') And (Priority=1)". With nothing typed, the result is "1=1
                    ' And (Priority=1)".
                    vSearchCriteria = "(" & SearchCriteria.Text & ")"
                Else
                    vSearchCriteria = "1=1"
                End If
                If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                    If Len(vSearchCriteria) > 0 Then
                        vSearchCriteria = vSearchCriteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        vSearchCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        ' The typed text is used alone only when no saved criterion has already produced a
        ' condition.
        If Trim(SearchCriteria.Text) <> "" And vSearchCriteria = "" Then
            If Len(vSearchCriteria) > 0 Then
                vSearchCriteria = vSearchCriteria & " And (" & SearchCriteria.Text & ")"
            Else
                vSearchCriteria = SearchCriteria.Text
            End If
        End If
        ' No criterion at all stores "1=1", a condition true for every row.
        If vSearchCriteria = "" Then
            vSearchCriteria = "1=1"
            Session.Remove("ProblemAssociationSearchCriteria")
            Session.Add("ProblemAssociationSearchCriteria", "1=1")
            vErrorFlag = True
        Else
            Dim bizObject As Object
            bizObject = CreateObject("EasyAccess.biz")
            ' The combined condition must pass both IsPlainCriteria and CheckCriteria. AndAlso
            ' skips the business-object call when the first check fails.
            vErrorFlag = IsPlainCriteria(vSearchCriteria) AndAlso bizObject.CheckCriteria(vModuleName, vSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If vErrorFlag = False Then
                Session.Remove("ProblemAssociationSearchCriteria")
                ' "1=2" is stored as the failed-search marker. BindData2 empties its count label
                ' when the stored criterion starts with it.
                Session.Add("ProblemAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & _
                         " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & _
                         """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                Session.Remove("ProblemAssociationSearchCriteria")
                Session.Add("ProblemAssociationSearchCriteria", vSearchCriteria)
            End If
        End If
        If vErrorFlag = True Then
            BindData2()
        End If
        ' Clears the highlight and lock keys so the refreshed grids show no selected row. It also
        ' returns the association form to its empty "add" state.
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemHighlightedModuleAssociationID")
        AssociationType.SelectedIndex = 0
        Status.SelectedIndex = 0
        AssociationDBID.Text = ""
        AssociatedID.Text = ""
        Description.Text = ""
        AssociatedEAModule.SelectedIndex = 0
        EAModuleID.Text = ""
        AssociatedDescription.Text = ""
        DeleteAssociation.Text = CStr(Application(Session("Language") & " Delete Association"))
        DeleteAssociation.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        AddAssociation.Text = CStr(Application(Session("Language") & " Add Association"))
        EAModuleID.Enabled = False
        AssociatedEAModule.Enabled = False
        BindData()
        Exit Sub
CheckError:
        ' Doubled quotes and CR/LF replaced by spaces keep the error text inside one single-line
        ' VBScript string literal.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                 Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & _
                 """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub

    End Sub
End Class
