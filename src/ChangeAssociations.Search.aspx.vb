Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        ' When the session's Tracing value is the string "False", any runtime error jumps to
        ' Err_Handler and is shown as a message box. With any other value, errors are not trapped
        ' here and propagate out of the click handler.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim ModuleName As String
        Dim SQLWhere As String
        Dim boolCriteriaOK As Boolean = True

        ' Paging restarts at the first page in two places. The session copy matters because
        ' BindData2 copies ChangeAssociationsDatagrid2PageIndex back onto Datagrid2 after it
        ' binds.
        Session.Remove("ChangeAssociationsDatagrid2PageIndex")
        Session.Add("ChangeAssociationsDatagrid2PageIndex", "0")
        Datagrid2.CurrentPageIndex = 0

        ' A module is required because the criteria check and the search both run against a single
        ' module. The message text is looked up in Application state under the key made of the
        ' session language, a space and the English sentence. It is sent as client-side VBScript
        ' that calls MsgBox.
        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Module to Search on.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        Else
            ModuleName = EAModule.SelectedItem.Text
        End If

        SQLWhere = ""


        ' A saved criterion is combined with the free-text criterion, each in parentheses. For
        ' example, free text Status='Open' with saved Priority=1 gives (Status='Open') And
        ' (Priority=1). With empty free text the result is 1=1 And (Priority=1).
        If Not (IsNothing(PreSavedCriteria.SelectedItem)) Then
            If Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then

                If Not Trim(SearchCriteria.Text) = "" Then
                    SQLWhere = "(" & SearchCriteria.Text & ")"
                Else
                    SQLWhere = "1=1"
                End If

                If Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                    If Len(SQLWhere) > 0 Then
                        SQLWhere = SQLWhere & " And (" & PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        SQLWhere = "(" & PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If
        ' This branch is reached only when no saved criterion built a clause. The free text then
        ' becomes the whole clause, without surrounding parentheses.
        If Not Trim(SearchCriteria.Text) = "" And SQLWhere = "" Then
            If Len(SQLWhere) > 0 Then
                SQLWhere = SQLWhere & " And (" & SearchCriteria.Text & ")"
            Else
                SQLWhere = SearchCriteria.Text
            End If
        End If

        ' With no criteria at all, 1=1 is stored so that BindData2 searches the selected module
        ' without any filter.
        If SQLWhere = "" Then
            SQLWhere = "1=1"
            Session.Remove("ChangeAssociationSearchCriteria")
            Session.Add("ChangeAssociationSearchCriteria", "1=1")
            boolCriteriaOK = True
        Else

            Dim objEAObject As Object
            objEAObject = CreateObject("EasyAccess.biz")
            ' AndAlso stops the business object's CheckCriteria from running when IsPlainCriteria
            ' already returned False. Both must pass before the clause is accepted.
            boolCriteriaOK = IsPlainCriteria(SQLWhere) AndAlso objEAObject.CheckCriteria(ModuleName, SQLWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objEAObject = Nothing
            If boolCriteriaOK = False Then
                Session.Remove("ChangeAssociationSearchCriteria")
                ' Storing 1=2 makes later binds return no rows. BindData2 checks for this prefix
                ' so that it hides the "No Records found" text.
                Session.Add("ChangeAssociationSearchCriteria", "1=2")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteira is invalid. It must be valid SQL Syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
                Exit Sub
            Else
                Session.Remove("ChangeAssociationSearchCriteria")
                Session.Add("ChangeAssociationSearchCriteria", SQLWhere)
            End If
        End If
        If boolCriteriaOK = True Then
            ' BindData2 reads the clause stored in session just above.
            BindData2()
        End If

        ' Clearing the highlighted, locked and module-association entries, together with the form
        ' fields below, returns the association editor to an empty, nothing-selected state after
        ' each search.
        Session.Remove("HighlightedChangeAssociationID")
        Session.Remove("RecordLockChangeAssociationID")
        Session.Remove("ChangeHighlightedModuleAssociationID")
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
        ' Yes and No stay disabled until a delete is requested. DeleteAssociation is re-enabled
        ' and relabelled to its normal text.
        Yes.Enabled = False
        No.Enabled = False

        AddAssociation.Text = Application.Item(Session("Language") & " Add Association")
        EAModuleID.Enabled = False
        AssociatedEAModule.Enabled = False
        BindData()
        Exit Sub
Err_Handler:
        ' Double quotes are doubled and CR/LF are turned into spaces so that the error text fits
        ' inside one VBScript string literal on a single line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
    End Sub

End Class
