Imports System.Configuration.ConfigurationManager
Imports Biz.BizObject
Imports Biz.BizSearch
Imports Biz.Util

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This runs on every request, first view and postback alike, because Handles Me.Init ties it
    ''' to the page's Init event and nothing here checks IsPostBack. The WithEvents fields above are
    ''' filled from the markup controls with matching IDs before Init fires, so those controls can
    ''' be used here. View state and posted form values are not yet applied at this point, so the
    ''' drop-down lists and date, duration and name text boxes still hold only their markup
    ''' defaults. Code that reads a selection or a typed value belongs in Load or in a control event
    ''' handler, not here. Property changes made during Init happen before view state tracking
    ''' starts, so they are not saved in view state and must be made again on each request, which
    ''' this handler does by running every time. Moving this call to Load would let later settings
    ''' be tracked and saved in view state.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
