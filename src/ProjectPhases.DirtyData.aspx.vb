' Keeps unsaved project-phase form input in session state under keys prefixed ProjectPhase and
' puts it back on the page's controls. RestoreDirtyData reads each key and, where a value is
' present, writes it to the matching control's text. ClearDirtyData removes the same set of keys,
' so a later restore finds nothing to apply. The two methods share only the key names, so a key
' added to or renamed in one must be changed in the other.
Imports System
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Data.SqlClient
Imports System.Drawing

Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Copies each stored value into its control; a key with no value leaves that control's current
    ''' text as it is rather than blanking it.
    ''' </summary>
    Private Sub RestoreDirtyData()
        ' When the session's Tracing value is "False", a runtime error jumps to ExceptionHandler
        ' and the sub ends quietly, keeping the fields already restored and skipping the rest;
        ' with any other value, including none, the error reaches the caller.
        If Session("Tracing") = "False" Then On Error GoTo ExceptionHandler
        ' Each value goes through CType to String, so a non-string object stored under one of
        ' these keys is converted or raises an error here.
        If Not IsNothing(Session("ProjectPhaseDBID")) Then Me.DBID.Text = CType(Session("ProjectPhaseDBID"), String)
        If Not IsNothing(Session("ProjectPhaseName")) Then Me.Name.Text = CType(Session("ProjectPhaseName"), String)
        If Not IsNothing(Session("ProjectPhaseDescription")) Then Me.Description.Text = CType(Session("ProjectPhaseDescription"), String)
        If Not IsNothing(Session("ProjectPhaseSequence")) Then Me.Sequence.Text = CType(Session("ProjectPhaseSequence"), String)
        If Not IsNothing(Session("ProjectPhaseDuration")) Then Me.Duration.Text = CType(Session("ProjectPhaseDuration"), String)
        If Not IsNothing(Session("ProjectPhaseProjectedCost")) Then Me.ProjectedCost.Text = CType(Session("ProjectPhaseProjectedCost"), String)
        If Not IsNothing(Session("ProjectPhaseCurrentCost")) Then Me.CurrentCost.Text = CType(Session("ProjectPhaseCurrentCost"), String)
        If Not IsNothing(Session("ProjectPhaseActualCost")) Then Me.ActualCost.Text = CType(Session("ProjectPhaseActualCost"), String)
        If Not IsNothing(Session("ProjectPhasePercentageCompleted")) Then Me.PercentageCompleted.Text = CType(Session("ProjectPhasePercentageCompleted"), String)
        If Not IsNothing(Session("ProjectPhaseProposedStart")) Then Me.ProposedStart.Text = CType(Session("ProjectPhaseProposedStart"), String)
        If Not IsNothing(Session("ProjectPhaseActualStart")) Then Me.ActualStart.Text = CType(Session("ProjectPhaseActualStart"), String)
        If Not IsNothing(Session("ProjectPhaseProposedEnd")) Then Me.ProposedEnd.Text = CType(Session("ProjectPhaseProposedEnd"), String)
        If Not IsNothing(Session("ProjectPhaseActualEnd")) Then Me.ActualEnd.Text = CType(Session("ProjectPhaseActualEnd"), String)
        If Not IsNothing(Session("ProjectPhaseDeadline")) Then Me.Deadline.Text = CType(Session("ProjectPhaseDeadline"), String)
        If Not IsNothing(Session("ProjectPhaseTier1")) Then Me.Tier1.Text = CType(Session("ProjectPhaseTier1"), String)
        If Not IsNothing(Session("ProjectPhaseTier2")) Then Me.Tier2.Text = CType(Session("ProjectPhaseTier2"), String)
        If Not IsNothing(Session("ProjectPhaseTier3")) Then Me.Tier3.Text = CType(Session("ProjectPhaseTier3"), String)
        If Not IsNothing(Session("ProjectPhaseTier4")) Then Me.Tier4.Text = CType(Session("ProjectPhaseTier4"), String)
        If Not IsNothing(Session("ProjectPhaseCategorizationID")) Then Me.ProjectPhaseCategorizationID.Text = CType(Session("ProjectPhaseCategorizationID"), String)
        If Not IsNothing(Session("ProjectPhaseComments")) Then Me.Comments.Text = CType(Session("ProjectPhaseComments"), String)
        If Not IsNothing(Session("ProjectPhaseStatus")) Then
            ' Setting SelectedIndex to 0 on an empty list would raise an error, so a blank item is
            ' added first.
            If Me.Status.Items.Count < 1 Then Me.Status.Items.Add("")
            Me.Status.SelectedIndex = 0
            ' The saved status becomes the text of item 0, which is now the selected entry; other
            ' items keep their own text.
            Me.Status.SelectedItem.Text = CType(Session("ProjectPhaseStatus"), String)
        End If
' Reached both by normal fall-through and by the error jump, so both paths leave the sub the same
' way.
ExceptionHandler:
    End Sub

    ''' <summary>
    ''' Removes every key that RestoreDirtyData reads; removing a key that is absent has no effect,
    ''' so repeated calls behave the same as one.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("ProjectPhaseDBID")
        Session.Remove("ProjectPhaseName")
        Session.Remove("ProjectPhaseDescription")
        Session.Remove("ProjectPhaseSequence")
        Session.Remove("ProjectPhaseDuration")
        Session.Remove("ProjectPhaseProjectedCost")
        Session.Remove("ProjectPhaseCurrentCost")
        Session.Remove("ProjectPhaseActualCost")
        Session.Remove("ProjectPhasePercentageCompleted")
        Session.Remove("ProjectPhaseProposedStart")
        Session.Remove("ProjectPhaseActualStart")
        Session.Remove("ProjectPhaseProposedEnd")
        Session.Remove("ProjectPhaseActualEnd")
        Session.Remove("ProjectPhaseDeadline")
        Session.Remove("ProjectPhaseTier1")
        Session.Remove("ProjectPhaseTier2")
        Session.Remove("ProjectPhaseTier3")
        Session.Remove("ProjectPhaseTier4")
        Session.Remove("ProjectPhaseCategorizationID")
        Session.Remove("ProjectPhaseComments")
        Session.Remove("ProjectPhaseStatus")
    End Sub

End Class
