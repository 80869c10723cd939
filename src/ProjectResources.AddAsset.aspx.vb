' Code-behind click handlers for a project resources page. The asset handler checks the user's
' permission and the numeric fields, then builds an array of "Column = value" fragments. It hands
' the array to a late-bound business object, which inserts a new project resource when no resource
' ID is held and otherwise updates that row. After saving it rebinds the page's data and resets
' the asset form. The clear handlers blank one panel's controls, remove that panel's session keys
' and redirect to reload the page, while the remove-player handlers switch the removal buttons
' between a confirm step and normal state.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

#Region "Click Events"

    ' Click event associated with AddAsset button
    Private Sub AddAsset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddAsset.Click

        Dim sSQL() As Object
        Dim oParameters As Object
        Dim oBiz As Object
        Dim sActionFlag As Integer

        ' Tracing is compared as the string "False". When tracing is off, any run-time error jumps
        ' to ErrorHandler at the end, so the handler stops without a message. When tracing is on,
        ' no handler is set and the error propagates.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim bizObject As New bizClass

        ' Single quotes in the login ID are doubled before the check. Any result other than True
        ' shows a message and stops before the login check below.
        If bizObject.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") <> True Then
            ' The message is rendered as a VBScript MsgBox block placed in the ErrorMessage label.
            ' Its text is looked up in Application state under the session language followed by
            ' the English key.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            bizObject = Nothing
            Exit Sub
        Else
            bizObject = Nothing
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'check mandatory fields
        If Trim(aAsset.SelectedItem.Text).Length = 0 Then
            ' An asset must be chosen, and the check runs on the selected item's display text.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Asset.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check standard rate
        If Trim(aStandardRate.Text) <> "" Then
            ' Each rate and cost field may be left blank. Only a non-blank value that IsNumeric
            ' rejects stops the save.
            If Not IsNumeric(aStandardRate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Standard Rate as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'check Overtime rate
        If Trim(aOvertimeRate.Text) <> "" Then
            If Not IsNumeric(aOvertimeRate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Overtime Rate as a Number, example 75.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'check Projected Cost
        If Trim(aProjectedCost.Text) <> "" Then
            If Not IsNumeric(aProjectedCost.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Projected Cost as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'check Actual Cost Rate
        If Trim(aActualCost.Text) <> "" Then
            If Not IsNumeric(aActualCost.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Actual Cost as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'populate array with values
        ReDim sSQL(255)

        Dim cn As New ADODB.Recordset

        ' Each slot of the 256-slot array holds one assignment: 0 type, 1 name, 2 and 3 rates, 4
        ' and 5 costs, 6 status, 7 project. Slots that are never set stay Nothing, so blank fields
        ' are left out.
        sSQL(0) = "ResourceType = 'Asset'"

        If Trim(aAsset.SelectedItem.Text) <> "" Then
            ' The asset's Value, not its displayed text, is stored as ResourceName.
            sSQL(1) = "ResourceName = '" & Replace(Trim(aAsset.SelectedItem.Value), "'", "''") & "'"
        End If

        If Trim(aStandardRate.Text) <> "" Then
            If IsNumeric(aStandardRate.Text) Then
                ' Rates are written unquoted, with commas turned into periods, so "50,5" becomes
                ' "StandardRate = 50.5".
                sSQL(2) = "StandardRate = " & Replace(aStandardRate.Text, ",", ".")
            End If
        End If

        If Trim(aOvertimeRate.Text) <> "" Then
            If IsNumeric(aOvertimeRate.Text) Then
                sSQL(3) = "OvertimeRate = " & Replace(aOvertimeRate.Text, ",", ".")
            End If
        End If

        If Not IsNothing(aProjectedCost.Text) Then
            If Trim(aProjectedCost.Text) <> "" Then
                ' CDec parses with the current culture and the invariant ToString writes a period
                ' decimal separator. For example, "1234.50" gives "ProjectedCost = '1234.50'",
                ' quoted unlike the rates.
                sSQL(4) = "ProjectedCost = '" & CDec(Trim(aProjectedCost.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture) & "'"
            End If
        End If

        If Not IsNothing(aActualCost.Text) Then
            If Trim(aActualCost.Text) <> "" Then
                sSQL(5) = "ActualCost = '" & CDec(Trim(aActualCost.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture) & "'"
            End If
        End If

        ' This guards against a status list with no selected item.
        If Not IsNothing(AssetStatus.SelectedItem) Then
            If Trim(AssetStatus.SelectedItem.Text) <> "" Then
                sSQL(6) = "ResourceStatus = '" & Replace(Trim(AssetStatus.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' The project comes from the session's record-lock project ID and is appended unquoted.
        sSQL(7) = "ProjectID=" & Session("RecordLockProjectID")
        ' An empty hidden resource ID means a new row, saved through EASave. Any other value means
        ' an update of that ID.
        If AssetResourceID.Text = "" Then
            oBiz = CreateObject("EasyAccess.biz")
            sActionFlag = oBiz.EASave("ProjectResource", "ProjectResourceID", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
        Else
            Dim lAssetResourceID As Long
            ' The ID must parse as an invariant integer: "42" gives the condition
            ' "ProjectResourceID = 42", while "4x" ends the handler without saving.
            If Not Long.TryParse(Trim(AssetResourceID.Text), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, lAssetResourceID) Then
                Exit Sub
            End If
            oParameters = lAssetResourceID.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim gidLoginID As String : gidLoginID = Session("LoginID")
            oBiz = CreateObject("EasyAccess.biz")
            sActionFlag = oBiz.EAupdate(oParameters, "ProjectResource", "ProjectResourceID = " & oParameters, gidLoginID, sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
        End If

        ' These bind calls run after either save path.
        BindData1()
        BindData2()
        BindData3()

        'reset menu options
        aAsset.SelectedIndex = 0
        ' After index 0 is selected, this blanks the text of that first list item itself, not just
        ' the selection.
        aAsset.SelectedItem.Text = ""
        aAsset.Enabled = True
        aStandardRate.Text = ""
        aOvertimeRate.Text = ""
        AssetStatus.SelectedIndex = 0
        AssetStatus.SelectedItem.Text = ""
        aActualCost.Text = ""
        aProjectedCost.Text = ""

        ' Button captions are restored from the language-keyed Application entries.
        AddAsset.Text = Application.Item(Session("Language") & " Add Asset")
        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")

        ' The removal buttons are disabled because the reset form no longer refers to a chosen
        ' resource.
        RemoveAssetNo.Enabled = False
        RemoveAsset.Enabled = False
        RemoveAssetYes.Enabled = False

' Both a normal finish and a trapped error reach this label and then leave the sub.
ErrorHandler:

    End Sub

    ' Click event associated with ProjectPlayerClear button
    Private Sub ProjectPlayerClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProjectPlayerClear.Click

        ' The player form is reset the same way as the asset form, including blanking the first
        ' item's text in each list.
        ppAgentList.SelectedIndex = 0
        ppAgentList.SelectedItem.Text = ""
        ppStandardRate.Text = ""
        ppOvertimeRate.Text = ""
        ppStatus.SelectedIndex = 0
        ppStatus.SelectedItem.Text = ""
        ppBookingType.SelectedIndex = 0
        ppBookingType.SelectedItem.Text = ""
        ppRole.SelectedIndex = 0
        ppRole.SelectedItem.Text = ""
        ProjectPlayerResourceID.Text = ""

        ' These keys hold the selected row index, the highlighted agent and the locked resource.
        ' Removing them drops the current selection.
        Session.Remove("ProjectResourcesPageProjectPlayersIndex")
        Session.Remove("HighlightedProjectPlayersAgentID")
        Session.Remove("RecordLockProjectPlayersResourceID")

        AddIndividual.Text = Application.Item(Session("Language") & " Add Individual")
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Remove Individual")

        RemoveProjectPlayerYes.Enabled = False
        RemoveProjectPlayerNo.Enabled = False
        ppAgentList.Enabled = True

        ' The saved field values for the player panel are dropped so the reload cannot restore
        ' them.
        Session.Remove("ProjectppAgentList")
        Session.Remove("ProjectppStandardRate")
        Session.Remove("ProjectppOvertimeRate")
        Session.Remove("ProjectppStatus")
        Session.Remove("ProjectppBookingType")
        Session.Remove("ProjectppRole")

        ' Redirect with one argument ends the current response, and the reload rebuilds the page
        ' from the cleared session.
        Response.Redirect("ProjectResources.aspx")

    End Sub

    ' Click event associated with AssetClear button
    Private Sub AssetClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AssetClear.Click

        aAsset.SelectedIndex = 0
        aAsset.SelectedItem.Text = ""
        aStandardRate.Text = ""
        aOvertimeRate.Text = ""
        AssetStatus.SelectedIndex = 0
        AssetStatus.SelectedItem.Text = ""
        aActualCost.Text = ""
        aProjectedCost.Text = ""

        ' With the hidden ID blank, the next AddAsset click takes the EASave insert path instead
        ' of updating.
        AssetResourceID.Text = ""
        Session.Remove("RecordLockProjectResourceAssetID")
        Session.Remove("ProjectResourcesPageAssetIndex")
        Session.Remove("HighlightedProjectResourceAssetID")

        AddAsset.Text = Application.Item(Session("Language") & " Add Asset")
        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")

        RemoveAssetNo.Enabled = False
        RemoveAssetYes.Enabled = False
        aAsset.Enabled = True

        ' The asset panel's saved field values are removed under the same key names they are
        ' stored with elsewhere.
        Session.Remove("ProjectaAsset")
        Session.Remove("ProjectaStanrdardRate")
        Session.Remove("ProjectaOvertimeRate")
        Session.Remove("ProjectassetStatus")
        Session.Remove("ProjectaProjectedCost")
        Session.Remove("ProjectaActualCost")

        Response.Redirect("ProjectResources.aspx")

    End Sub

    ' Click event associated with SteeringCommitteeClear button
    Private Sub SteeringCommitteeClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SteeringCommitteeClear.Click

        ' The steering committee form is reset like the other panels.
        scAgentList.SelectedIndex = 0
        scAgentList.SelectedItem.Text = ""
        scStandardRate.Text = ""
        scOvertimeRate.Text = ""
        scStatus.SelectedIndex = 0
        scStatus.SelectedItem.Text = ""
        scBookingType.SelectedIndex = 0
        scBookingType.SelectedItem.Text = ""
        scRole.SelectedIndex = 0
        scRole.SelectedItem.Text = ""
        SteeringCommitteeResourceID.Text = ""

        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
        Session.Remove("HighlightedSteeringCommitteeAgentID")
        Session.Remove("RecordLockSteeringCommitteeResourceID")

        AddSteeringCommitteeResource.Text = Application.Item(Session("Language") & " Add Individual")
        ' Besides its own fields, this handler resets the Remove Asset caption and disables the
        ' asset yes/no buttons.
        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")

        RemoveAssetNo.Enabled = False
        RemoveAssetYes.Enabled = False
        scAgentList.Enabled = True

        ' The steering committee panel's saved field values are removed before the reload.
        Session.Remove("ProjectscAgentList")
        Session.Remove("ProjectscStandardRate")
        Session.Remove("ProjectscStatus")
        Session.Remove("ProjectscOvertimeRate")
        Session.Remove("ProjectscBookingType")
        Session.Remove("ProjectscRole")

        Response.Redirect("ProjectResources.aspx")

    End Sub

    ' Click event associated with RemoveProjectPlayer button
    Private Sub RemoveProjectPlayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveProjectPlayer.Click

        ' The first click only asks for confirmation: the button shows the question, disables
        ' itself and enables the yes and no buttons.
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Are you sure?")

        RemoveProjectPlayer.Enabled = False
        RemoveProjectPlayerNo.Enabled = True
        RemoveProjectPlayerYes.Enabled = True

    End Sub

    ' Click event associated with RemoveProjectPlayerNo button
    Private Sub RemoveProjectPlayerNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveProjectPlayerNo.Click

        ' Choosing no restores the caption and re-enables the remove button, leaving nothing
        ' removed.
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Remove Player")

        RemoveProjectPlayer.Enabled = True
        RemoveProjectPlayerNo.Enabled = False
        RemoveProjectPlayerYes.Enabled = False

    End Sub

#End Region

End Class
