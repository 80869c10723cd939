Imports System.Data.SqlClient

Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Builds a WHERE clause from the free-text criteria and any chosen saved criteria, then
    ''' validates it. It stores the clause in Session("RequisitionAssociationSearchCriteria"), where
    ''' BindData2 reads it, and rebinds the results. Afterwards it clears the association edit
    ''' fields and calls BindData.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click

        ' With tracing off, any runtime error jumps to EndTracing and the handler ends with no
        ' message.
        If Session("Tracing") = "False" Then
            On Error GoTo EndTracing

        End If
        Dim ModuleType As String
        Dim Bizobject As Object
        Dim UserCriteria As String
        Dim Checked As Boolean = True

        'ensure Module if Selected      
        If (Trim(EAModule.SelectedItem.Text) = "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ModuleType = EAModule.SelectedItem.Text
        
        'check the criteria for correct SQL Syntax.        
        UserCriteria = ""
        ' When a saved criteria entry is chosen, it is ANDed with the free text. For example, text
        ' "Status='Open'" and saved "Priority=1" give "(Status='Open') And (Priority=1)". With no
        ' text, the result is "1=1 And (Priority=1)".
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If (Trim(PreSavedCriteria.SelectedItem.Text) <> "") Then 'Entity field Selected
                If (Trim(SearchCriteria.Text) <> "") Then
                    UserCriteria = "(" & SearchCriteria.Text & ")"
                Else
                    UserCriteria = "1=1"
                End If
                If (Trim(PreSavedCriteria.SelectedItem.Text) <> "") Then
                    If Len(UserCriteria) > 0 Then
                        UserCriteria = UserCriteria & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        UserCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        ' This runs only when no saved criteria entry was used. The free text is then taken as-is,
        ' without parentheses.
        If (Trim(SearchCriteria.Text) <> "") And UserCriteria = "" Then
            If Len(UserCriteria) > 0 Then
                UserCriteria = UserCriteria & " And (" & SearchCriteria.Text & ")"
            Else
                UserCriteria = SearchCriteria.Text
            End If
        End If
        ' No criteria at all stores "1=1", which matches every row, and the checker is not called.
        If UserCriteria = "" Then
            UserCriteria = "1=1"
            Session.Remove("RequisitionAssociationSearchCriteria")
            Session.Add("RequisitionAssociationSearchCriteria", "1=1")
            Checked = True
        Else
            Bizobject = CreateObject("EasyAccess.biz")
            Checked = IsPlainCriteria(UserCriteria) AndAlso Bizobject.CheckCriteria(ModuleType, UserCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Bizobject = Nothing
            ' A rejected clause stores "1=2", so later BindData2 calls find no rows. BindData2
            ' uses the "1=2" prefix to suppress its "no records" message. Exit Sub skips the
            ' rebind and the form reset.
            If Checked = False Then
                Session.Remove("RequisitionAssociationSearchCriteria")
                Session.Add("RequisitionAssociationSearchCriteria", "1=2")
                Response.Write("<script language=""vbscript"">MsgBox(""Advanced Search Criteria is invalid. Must be valid SQL syntax."")</script>")
                Exit Sub
            End If
            Session.Remove("RequisitionAssociationSearchCriteria")
            Session.Add("RequisitionAssociationSearchCriteria", UserCriteria)
        End If

        ' Checked is True on every path that reaches this point, so BindData2 always runs here.
        If Checked Then
            BindData2()
        End If
        ' The result set has changed, so the stored highlight and lock keys are removed and every
        ' association edit field goes back to its first or empty value.
        Session.Remove("HighlightedRequisitionAssociationID")
        Session.Remove("RecordLockRequisitionAssociationID")
        Session.Remove("RequisitionHighlightedModuleAssociationID")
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
EndTracing:
    End Sub


End Class
