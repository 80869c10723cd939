' Declares the fields of an ASP.NET web page's code-behind class, one for each server control,
' plus a per-request string field and an empty constructor. The runtime binds each field to the
' control in the page markup whose ID matches the field name. Option Explicit On makes every
' variable in this file need a declaration before use.
Option Explicit On

Partial Public Class AssetSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets any part of this partial class attach a handler to a control's events with a
    ''' Handles clause. Protected lets the page class built from the markup, which derives from this
    ''' class, assign the control instances.
    ''' </summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuickSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StartDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SortByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SortOrderLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SupportDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeployedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PurchaseOrderLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PurchaseOrder As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SupplierLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BackupAssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BackupAssetID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents OwnerLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Literal renders its Text with no surrounding element of its own. Any markup put into it
    ''' therefore goes straight into the page output.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents SaveCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeletePreSavedCriteria As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The selected value of a DropDownList is kept across postbacks through view state, as long as
    ''' its items are not rebuilt before it is read.
    ''' </summary>
    Protected WithEvents AssetClass As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClassLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SerialNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SerialNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PreDefinedAssets As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SelectCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PreSavedCriteria As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Licenses As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Dim at class level makes this field Private. ASP.NET creates a new page instance for each
    ''' request, so a value stored here is gone on the next postback unless it is kept somewhere
    ''' else, such as in view state or the session.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' The constructor runs before the framework builds the control tree. Code placed here cannot
    ''' use any of the control fields above, because they are still Nothing at that point.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
