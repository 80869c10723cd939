' Declares the controls of an ASP.NET page as protected WithEvents fields: text boxes and
' drop-down lists for address, contact, status, service-level and comment values, plus matching
' labels, Yes and No buttons, a DataGrid, a panel and two link buttons, with an empty constructor.
Partial Public Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field starts as Nothing; assigning a control to it makes Visual Basic detach
    ''' any Handles-bound handlers from the previous object and attach them to the new one.
    ''' </summary>
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' State is labelled by StateProvLabel, not by a label named after it.
    ''' </summary>
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Fax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Country As System.Web.UI.WebControls.TextBox
    Protected WithEvents Zip As System.Web.UI.WebControls.TextBox
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label

    Protected WithEvents AddressLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CityLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StateProvLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CountryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ZipLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents FaxLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SLALabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The Yes and No buttons are plain Button fields, so their clicks reach code only through
    ''' handlers attached to these fields.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' DebuggerNonUserCode makes debuggers step over this empty constructor; the base Page
    ''' constructor still runs implicitly.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

End Class
