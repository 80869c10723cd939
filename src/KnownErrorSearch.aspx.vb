Imports Biz.KnownErrorSearch
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class KnownErrorSearch
    Inherits System.Web.UI.Page
    Private CurrentSession As String

    ''' <summary>
    ''' ASP.NET creates the page through a parameterless constructor, so this one must stay
    ''' public and take no arguments.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' ASP.NET fills each of these fields with the server control whose ID in the page markup
    ''' matches the field name exactly. Renaming only the field or only the control ID leaves the
    ''' field Nothing at run time. Protected access lets the class generated from the markup, which
    ''' derives from this one, assign them.
    ''' </summary>
    Protected WithEvents PriorityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' WithEvents lets a method in this class subscribe to a button's Click event with a Handles
    ''' clause; without the keyword such clauses fail to compile.
    ''' </summary>
    Protected WithEvents QuickSearch As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' AssignedToLabel1 and StatusLabel1 are separate controls from AssignedToLabel and
    ''' StatusLabel, so each needs its own markup element with a matching ID.
    ''' </summary>
    Protected WithEvents AssignedToLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortOrderLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The Checked value reflects what the user posted only after ASP.NET has loaded postback data,
    ''' so it is not yet current during Init.
    ''' </summary>
    Protected WithEvents SaveSrchCheckBox As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A LinkButton renders as a link but posts the page back and raises Click on the server
    ''' instead of navigating.
    ''' </summary>
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Worklog As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SelectCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    Protected WithEvents StartNewKnownError As System.Web.UI.WebControls.LinkButton
    Protected WithEvents KnownErrorIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ManagerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ImpactLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A field with no matching control in the markup simply stays Nothing, and this only fails
    ''' when code dereferences it.
    ''' </summary>
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
End Class
