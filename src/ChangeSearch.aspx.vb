Partial Public Class ChangeSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is bound to the page's server control whose ID matches the field name, so
    ''' renaming a field or its control ID alone leaves the field Nothing at run time. WithEvents
    ''' lets a method handle the control's events with a Handles clause on the field.
    ''' </summary>
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StartDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SortByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SortOrderLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Logout is a Button while the navigation items below are LinkButtons; both post the form back
    ''' and raise Click on the server, but a LinkButton does so through a script link rather than a
    ''' submit input.
    ''' </summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Categorizationlabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DatabaseLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Platformlabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ProductLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SLALabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClassificationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImpactLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RiskLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ChangeManagerLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Assign is declared as a Label, so it raises no Click; only lifecycle events such as Init,
    ''' Load and DataBinding can be handled through it.
    ''' </summary>
    Protected WithEvents Assign As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Assignmentlabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ChangeConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewChange As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ErrorMessage is a Literal, which renders its Text with no wrapping element, unlike the
    ''' Labels here, which render a span that can carry styling.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ChangeIDLookup As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ValuesList raises SelectedIndexChanged only on a postback; without AutoPostBack the event
    ''' waits until another control, such as a button, submits the form. Its selection is restored
    ''' from posted data before the handlers run.
    ''' </summary>
    Protected WithEvents ValuesList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RequestFieldLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FieldValueLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' StatusLabel1 is a separate control from StatusLabel, and each needs its own ID to be bound.
    ''' </summary>
    Protected WithEvents StatusLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ContactLabel As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' ASP.NET creates the page through this public parameterless constructor. The control fields
    ''' are still Nothing here because the control tree is built after construction, so read or set
    ''' them in Init or Load instead.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
