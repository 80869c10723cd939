' Declares the server controls that a web page's code works with: buttons and link buttons for
' navigation and account actions, a drop-down list, a report viewer, link buttons and panels named
' by a letter and two digits, and labels named for the weekdays. Each control is a Protected
' WithEvents field, so methods of this class can bind its events through Handles clauses, and the
' page framework fills each field from the markup control whose ID matches. The only method is an
' empty parameterless constructor.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a different control to one moves any
    ''' Handles-bound handlers from the old instance to the new one; a field still Nothing throws a
    ''' NullReferenceException on first member access.
    ''' </summary>
    Protected WithEvents Status As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ShowChangeSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Change As System.Web.UI.WebControls.Button
    Protected WithEvents Agents As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents ShowToday As System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents PrintTimesheet As System.Web.UI.WebControls.Button
    Protected WithEvents PrintDetailReport As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The viewer type comes from CrystalDecisions.Web, which is not among the imports, so it has
    ''' to stay fully qualified.
    ''' </summary>
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents NextMonth As System.Web.UI.WebControls.Button
    Protected WithEvents PreviousMonth As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' These two-digit names are not a full sequence, since C11, C13 and C14 have no plain link
    ''' button, so a name built from two numbers may match no field.
    ''' </summary>
    Protected WithEvents C12 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C15 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so this lowercase name is the same as C16 and
    ''' no separate C16 field can be declared beside it.
    ''' </summary>
    Protected WithEvents c16 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C17 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C21 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C22 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C23 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C24 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C25 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C26 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C27 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C31 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C32 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C33 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C34 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C35 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C36 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C37 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C41 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C42 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C43 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C44 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C45 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C46 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C47 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C51 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C54 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C53 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C52 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C55 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C56 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C57 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DayTimer As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The TotalEntries and TotalHours links cover only some prefixes, and a prefix may have one
    ''' kind without the other: C13 has both, while C17 has only TotalHours.
    ''' </summary>
    Protected WithEvents C11TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C13TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C13TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C12TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C12TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C34TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C33TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C32TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C31TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C17TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C16TotalHours As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Panels exist for only a few prefixes and overlap the link buttons only in part: C45, C46 and
    ''' C51 have both, while C62, C63, C64 and C67 have only a panel.
    ''' </summary>
    Protected WithEvents C63Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C62Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C46Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C64Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C45Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C67Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents C11TotalHours As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C26TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C25TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C24TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C23TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C22TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C27TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents C31TotalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowBillableHours As System.Web.UI.WebControls.Button
    Protected WithEvents C51Panel As System.Web.UI.WebControls.Panel
    Protected WithEvents ShowDayTimerCount As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The seven weekday labels are separate fields rather than an array, so code that sets them
    ''' per day must name each one.
    ''' </summary>
    Protected WithEvents Sunday As System.Web.UI.WebControls.Label
    Protected WithEvents Monday As System.Web.UI.WebControls.Label
    Protected WithEvents Tuesday As System.Web.UI.WebControls.Label
    Protected WithEvents Wednesday As System.Web.UI.WebControls.Label
    Protected WithEvents Thursday As System.Web.UI.WebControls.Label
    Protected WithEvents Friday As System.Web.UI.WebControls.Label
    Protected WithEvents Saturday As System.Web.UI.WebControls.Label
    Protected WithEvents BackToChange As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowMySchedule As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' ASP.NET creates the page through this parameterless constructor; with an empty body the
    ''' control fields are still Nothing here and are assigned only later, when the framework builds
    ''' the control tree, and DebuggerNonUserCode lets the debugger step over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
    End Sub

End Class
