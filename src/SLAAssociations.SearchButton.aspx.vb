Imports System.Data.SqlClient

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

#Region " Search "

    ''' <summary>
    ''' Builds a Where clause from the selected saved criteria and the typed criteria, validates it,
    ''' and stores it in Session("SLAAssociationSearchCriteria") for BindData2. It then clears the
    ''' current association selection and resets the form.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        'search any items must exist or valid search criteria, decided which is true
        Dim ModuleIsSelected As String
        Dim SearchCriteriaEntered As String

        Dim CriteriaIsValid As Boolean = True

        Dim WhereClause As String
        Dim bizObject As Object

        ' A module must be chosen, because CheckCriteria validates the clause against that module.
        If Trim(Me.EAModule.SelectedItem.Text) = "" Then
            'prompt a warning message and exit this sub if no EAModule selected 
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Module to search on.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            ModuleIsSelected = Me.EAModule.SelectedItem.Text
        End If

        WhereClause = ""

        If Not IsNothing(Me.PreSavedCriteria.SelectedItem) Then
            If Not (Trim(Me.PreSavedCriteria.SelectedItem.Text) = "") Then
                If Not (Trim(Me.SearchCriteria.Text) = "") Then
                    ' A list item's text is the saved criteria itself. With typed "Priority=1" and
                    ' saved "Status='Open'", the result is "(Priority=1) And (Status='Open')".
                    WhereClause = "(" & Me.SearchCriteria.Text & ")"
                Else
                    ' With no typed text the clause starts as "1=1", so a saved "Status='Open'"
                    ' gives "1=1 And (Status='Open')".
                    WhereClause = "1=1"
                End If
                If Not (Trim(Me.PreSavedCriteria.SelectedItem.Text) = "") Then
                    If Len(WhereClause) > 0 Then
                        WhereClause = WhereClause & " And (" & Me.PreSavedCriteria.SelectedItem.Text & ")"
                    Else
                        WhereClause = "(" & Me.PreSavedCriteria.SelectedItem.Text & ")"
                    End If
                End If
            End If
        End If

        ' This branch is reached only when no saved criteria was used. The typed text is then
        ' taken as is, without parentheses.
        If Not (Trim(Me.SearchCriteria.Text) = "") And WhereClause = "" Then
            If Len(WhereClause) > 0 Then
                WhereClause = WhereClause & " And (" & Me.SearchCriteria.Text & ")"
            Else
                WhereClause = Me.SearchCriteria.Text
            End If

        End If

        ' With nothing entered, "1=1" is stored so that every row matches.
        If WhereClause = "" Then
            WhereClause = "1=1"
            Session.Remove("SLAAssociationSearchCriteria")
            Session.Add("SLAAssociationSearchCriteria", "1=1")
            CriteriaIsValid = True
        Else

            bizObject = CreateObject("EasyAccess.biz")
            ' AndAlso means CheckCriteria is called only when IsPlainCriteria passes.
            CriteriaIsValid = IsPlainCriteria(WhereClause) AndAlso bizObject.CheckCriteria(ModuleIsSelected, WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If Not CriteriaIsValid Then
                Session.Remove("SLAAssociationSearchCriteria")
                ' Invalid text stores "1=2". BindData2 reads this prefix and then shows no "No
                ' Records" message.
                Session.Add("SLAAssociationSearchCriteria", "1=2")
                Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use SQL Where clause syntax.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                'criterial is valid
                'let's save the search criteria in a session var for display
                Session.Remove("SLAAssociationSearchCriteria")
                Session.Add("SLAAssociationSearchCriteria", WhereClause)
            End If

        End If

        If CriteriaIsValid Then
            'wherecause is to used to find out any records satisfied the search criteria
            BindData2()
        End If


        ' Forgets the highlighted and locked association, so the form below starts blank.
        Session.Remove("HighlightedSLAAssociationID")
        Session.Remove("RecordLockSLAAssociationID")
        Session.Remove("SLAHighlightedModuleAssociationID")
        'reset the control's status
        Me.AssociationType.SelectedIndex = 0
        Me.Status.SelectedIndex = 0
        Me.AssociationDBID.Text = ""
        Me.AssociatedID.Text = ""
        Me.Description.Text = ""
        Me.AssociatedEAModule.SelectedIndex = 0
        Me.EAModuleID.Text = ""
        Me.AssociatedDescription.Text = ""


        Me.DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        Me.DeleteAssociation.Enabled = True
        Me.Yes.Enabled = False
        Me.No.Enabled = False
        Me.AddAssociation.Text = Application.Item(Session("Language") & " Add Association")


        'field disabled
        Me.EAModuleID.Enabled = False
        Me.AssociatedEAModule.Enabled = False

        Call BindData()
        Exit Sub

PROC_ERR:
        ' A fixed message is shown instead of Err.Description.
        Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & "The search could not be completed." & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

    End Sub

#End Region

End Class
