Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    '''<summary>
    '''Priority control.
    '''</summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PriorityLabel control.
    '''</summary>
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Comment control.
    '''</summary>
    Protected WithEvents Comment As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BackupProjectIDLabel control.
    '''</summary>
    Protected WithEvents BackupProjectIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ReceivedDateLabel control.
    '''</summary>
    Protected WithEvents ReceivedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DeployedDateLabel control.
    '''</summary>
    Protected WithEvents DeployedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DBID control.
    '''</summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DBIDLabel control.
    '''</summary>
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Yes control.
    '''</summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''No control.
    '''</summary>
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''About control.
    '''</summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''SiteFeedback control.
    '''</summary>
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''StartNewIncident control.
    '''</summary>
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LinkButton1 control.
    '''</summary>
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''FrequentlyAsked control.
    '''</summary>
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangeSettings control.
    '''</summary>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangePassword control.
    '''</summary>
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Logout control.
    '''</summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MainConsole control.
    '''</summary>
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''AssignedTo control.
    '''</summary>
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AssignedToLabel control.
    '''</summary>
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GeneralInformationLabel control.
    '''</summary>
    Protected WithEvents GeneralInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ViewAssigneeProfile control.
    '''</summary>
    Protected WithEvents ViewAssigneeProfile As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TagNumberLabel control.
    '''</summary>
    Protected WithEvents TagNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ModelNumberLabel control.
    '''</summary>
    Protected WithEvents ModelNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DateInformationLabel control.
    '''</summary>
    Protected WithEvents DateInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MfgLabel control.
    '''</summary>
    Protected WithEvents MfgLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ReturnDateLabel control.
    '''</summary>
    Protected WithEvents ReturnDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DisposalDateLabel control.
    '''</summary>
    Protected WithEvents DisposalDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AvailabilityDateLabel control.
    '''</summary>
    Protected WithEvents AvailabilityDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier1Label control.
    '''</summary>
    Protected WithEvents Tier1Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier2Label control.
    '''</summary>
    Protected WithEvents Tier2Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier3Label control.
    '''</summary>
    Protected WithEvents Tier3Label As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Dependencies As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ProjectType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ViewDepartment As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Literal renders only its Text, with no wrapping element. It therefore cannot carry a
    ''' CssClass or style of its own, and any styling comes from the surrounding markup.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Tier1 is a TextBox, while Tier2, Tier3 and Tier4 are DropDownLists. Its value is read and
    ''' set through Text, and it has no SelectedValue or Items. Code that loops over the tiers
    ''' cannot treat all four as DropDownList.
    ''' </summary>
    Protected WithEvents Tier1 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' The page is created through the generated derived class, whose constructor calls this
    ''' parameterless one. It must stay public and parameterless even if other constructors are
    ''' added. Controls are not yet assigned when it runs, so it must not touch any of the fields
    ''' above.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
