' Fills the text of this page's labels, buttons and links from application-wide state, looking
' each one up under a key built from the session's language and a fixed English phrase, so the
' page reads in the user's chosen language.
Partial Class ProjectResources
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each control's text comes from Application.Item, keyed by Session("Language") followed by a
    ''' space and a phrase: a language value of "French" makes the Search button read the entry
    ''' stored under "French Search". A key with no application entry yields Nothing. Because the
    ''' &amp; operator treats a missing session value as empty text, an unset language produces keys
    ''' such as " Search". Order only matters where a control is written twice; every other line
    ''' sets its own control.
    ''' </summary>
    Private Sub Translate()

        ResourceLabel.Text = Application.Item(Session("Language") & " Project Resources")
        Label7.Text = Application.Item(Session("Language") & " Project Players")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Project.Text = Application.Item(Session("Language") & " Project")
        Resources.Text = Application.Item(Session("Language") & " Resources")
        Phases.Text = Application.Item(Session("Language") & " Phases")
        Items.Text = Application.Item(Session("Language") & " Items")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Dependencies.Text = Application.Item(Session("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session("Language") & " Tracking")
        CurrentlyNoProjectPlayersLabel.Text = Application.Item(Session("Language") & " Currently No Project Players")

        ' Phrases such as Standard Rate, Overtime Rate, Status, Booking Type and Role are looked
        ' up again in the steering committee and asset blocks, so one application entry supplies
        ' the text for several controls across the page.
        Label16.Text = Application.Item(Session("Language") & " AgentID")
        Label17.Text = Application.Item(Session("Language") & " Standard Rate")
        Label18.Text = Application.Item(Session("Language") & " Overtime Rate")
        Label14.Text = Application.Item(Session("Language") & " Status")

        Label19.Text = Application.Item(Session("Language") & " Booking Type")
        Label1.Text = Application.Item(Session("Language") & " Location")
        Label6.Text = Application.Item(Session("Language") & " Role")

        AddIndividual.Text = Application.Item(Session("Language") & " Add Player")
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Remove Player")
        ' Player, member and asset confirmations all read the same Yes and No entries, so those
        ' buttons show identical words in each section.
        RemoveProjectPlayerYes.Text = Application.Item(Session("Language") & " Yes")
        RemoveProjectPlayerNo.Text = Application.Item(Session("Language") & " No")
        ProjectPlayerResourceIDLabel.Text = Application.Item(Session("Language") & " Project Player Resource ID")
        ProjectPlayerClear.Text = Application.Item(Session("Language") & " Clear")

        Label20.Text = Application.Item(Session("Language") & " Steering Committee")
        CurrentlyNoSteeringCommitteeMembersLabel.Text = Application.Item(Session("Language") & " Currently No Steering Committee Members")

        ' This second assignment to Label1 replaces the Location text set a few lines earlier, so
        ' Label1 ends up showing the AgentID entry; moving either line changes which text appears.
        Label1.Text = Application.Item(Session("Language") & " AgentID")
        Label2.Text = Application.Item(Session("Language") & " Standard Rate")
        Label3.Text = Application.Item(Session("Language") & " Overtime Rate")
        Label15.Text = Application.Item(Session("Language") & " Status")

        Label5.Text = Application.Item(Session("Language") & " Booking Type")
        Label4.Text = Application.Item(Session("Language") & " Role")

        AddSteeringCommitteeResource.Text = Application.Item(Session("Language") & " Add Member")
        RemoveSteeringCommitteeMember.Text = Application.Item(Session("Language") & " Remove Member")
        RemoveSteeringCommitteeMemberNo.Text = Application.Item(Session("Language") & " No")
        RemoveSteeringCommitteeMemberYes.Text = Application.Item(Session("Language") & " Yes")
        SteeringCommitteeClear.Text = Application.Item(Session("Language") & " Clear")

        Label9.Text = Application.Item(Session("Language") & " Assets")
        CurrentlyNoProjectAssetsLabel.Text = Application.Item(Session("Language") & " Currently No Project Assets")

        Label8.Text = Application.Item(Session("Language") & " Asset")
        Label13.Text = Application.Item(Session("Language") & " Standard Rate")
        Label12.Text = Application.Item(Session("Language") & " Overtime Rate")
        ' Label15 already received the Status entry in the steering committee block, so this
        ' repeated assignment leaves its text the same.
        Label15.Text = Application.Item(Session("Language") & " Status")

        Label11.Text = Application.Item(Session("Language") & " Projected Costs")
        Label10.Text = Application.Item(Session("Language") & " Actual Cost")
        AddAsset.Text = Application.Item(Session("Language") & " Add Asset")
        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")

        ' The asset Clear button shares the Clear entry with the player and steering committee
        ' Clear buttons.
        AssetClear.Text = Application.Item(Session("Language") & " Clear")

        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")

        RemoveAssetYes.Text = Application.Item(Session("Language") & " Yes")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        RemoveAssetNo.Text = Application.Item(Session("Language") & " No")
        AssetResourceIDLabel.Text = Application.Item(Session("Language") & " Asset Resource ID")
        ' This is the last lookup in the method; like every line above, it writes only the Text
        ' property and changes no other control state.
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Projects")

    End Sub

End Class
