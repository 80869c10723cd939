' Prepares the task associations page on each load. It sends contact logins to their console page
' and picks the current task, taking a record-locked task first. It fills the module,
' association-type and status drop-downs from the business COM object, but only when they are
' empty, and binds the associations grid with its saved page and highlighted row. On first load
' with a locked association in session, it copies that record into the edit fields, oriented by
' the task's side of the association, and switches the buttons to modify and delete. Postbacks
' also bind the second grid, and first loads finish by restoring unsaved form data.
Option Strict Off
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class TaskAssociations
	Inherits System.Web.UI.Page


#Region " Page Load "
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		' The error handler is installed only when tracing is exactly "False"; with any other
		' value, runtime errors are not sent to Error.aspx.
		If Session("Tracing") = "False" Then : On Error GoTo errorhandler : End If

		' Both contact login types are redirected before any data is loaded.
		If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
			Response.Redirect(Session("ConsolePage"))
		End If
		ErrorMessage.Text = "" 'Re-set Error Message

           Dim objtaskRS As New ADODB.Recordset
           Dim obj As Object

           ' A record-locked task ID replaces whatever CurrentTask held, so the labels and the
           ' association data follow the locked task.
           If Not IsNothing(Session("RecordLockTaskID")) Then
               Session.Remove("CurrentTask")
               Session.Add("CurrentTask", Session("RecordLockTaskID"))
           End If

           If Not IsNothing(Session("CurrentTask")) Then
               ' Captions come from the Application("Item") lookup, keyed by language plus phrase,
               ' such as "English Associations for Task", followed by the task number.
               AssociationLabel.Text = Application("Item")(Session("Language") & " Associations for Task") & " " & Session("CurrentTask")
               PrimaryDescriptionLabel.Text = Application("Item")(Session("Language") & " Description for Task") & " " & Session("CurrentTask")
           Else
               AssociationLabel.Text = Application("Item")(Session("Language") & " Task Associations")
           End If

           If Not (Page.IsPostBack) Then
               LoadTooltips()
           End If
           If Session("Language") <> "English" And Page.IsPostBack = False Then
               Translate()
           End If

           ' An empty list means it has not been filled yet, so the query runs only while the
           ' control holds no items.
           If EAModule.Items.Count < 1 Then
               ' The blank first entry gives each module list a "nothing chosen" choice, and both
               ' lists are filled from the same rows.
               EAModule.Items.Add(" ")
               AssociatedEAModule.Items.Add(" ")

               obj = CreateObject("BeldaLia.biz")
               objtaskRS = obj.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

               ' MoveFirst is only called on a non-empty recordset, because ADO raises an error
               ' for MoveFirst on an empty one.
               If Not objtaskRS.EOF Then objtaskRS.MoveFirst()

               Do While Not objtaskRS.EOF
                   EAModule.Items.Add(objtaskRS.Fields("EAModule").Value)
                   AssociatedEAModule.Items.Add(objtaskRS.Fields("EAModule").Value)
                   objtaskRS.MoveNext()
               Loop

               objtaskRS.Close()
               obj = Nothing
           End If

           If AssociationType.Items.Count < 1 Then
               AssociationType.Items.Add(" ")

               obj = CreateObject("BeldaLia.biz")
               ' The column text holds a complete first SELECT, a UNION and a second SELECT with
               ' primary and secondary swapped. Each valid Task or Global type pair therefore
               ' appears in both directions, so a pair (A, B) yields rows A→B and B→A.
               objtaskRS = obj.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Task' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Task' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
               If Not objtaskRS.EOF Then objtaskRS.MoveFirst()

               Do While Not objtaskRS.EOF
                   AssociationType.Items.Add(objtaskRS.Fields("C1").Value)
                   ' Each item shows C1 as its text and stores the matching opposite type C2 as
                   ' its value. The lookups below match on the text only.
                   AssociationType.Items(AssociationType.Items.Count - 1).Text = CStr(objtaskRS.Fields("C1").Value)
                   AssociationType.Items(AssociationType.Items.Count - 1).Value = CStr(objtaskRS.Fields("C2").Value)
                   objtaskRS.MoveNext()
               Loop
               objtaskRS.Close()
               obj = Nothing
           End If

           If Status.Items.Count < 1 Then
               Status.Items.Add(" ")
               obj = CreateObject("BeldaLia.biz")
               ' Statuses come from the business object's status list for associations.
               objtaskRS = obj.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)

               If Not objtaskRS.EOF Then objtaskRS.MoveFirst()

               Do While objtaskRS.EOF = False
                   Status.Items.Add(objtaskRS.Fields("Status").value)
                   objtaskRS.MoveNext()
               Loop

               objtaskRS.Close()
               obj = Nothing
           End If

           ' The saved page index must be set before BindData, or the grid would bind to its
           ' current page.
           If Not IsNothing(Session("TaskAssociationsPageIndex")) Then
               DataGrid1.CurrentPageIndex = Session("TaskAssociationsPageIndex")
           End If
           BindData()

           ' The saved row index is checked against the rows actually bound, so an index of 7 on a
           ' page holding 5 rows is ignored. AndAlso keeps CInt from running when the session
           ' value is missing.
           If Not IsNothing(Session("HighlightedTaskAssociationID")) AndAlso CInt(Session("HighlightedTaskAssociationID")) < DataGrid1.Items.Count Then
               DataGrid1.SelectedIndex = Session("HighlightedTaskAssociationID")
               DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
               DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
           End If

           ' Record loading happens only on first load, so values the user typed are not
           ' overwritten on postback.
           If Not IsNothing(Session("RecordLockTaskAssociationID")) And Not Page.IsPostBack Then

               obj = CreateObject("BeldaLia.biz")
               ' Val and CLng reduce the session value to a number before it enters the filter;
               ' for example, "42abc" becomes 42.
               objtaskRS = obj.EAGet("Association", "*", "AssociationID =" & CLng(Val(Session("RecordLockTaskAssociationID"))), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

               If objtaskRS.EOF = False Then
                   objtaskRS.MoveFirst()
               End If

               If objtaskRS.EOF = False Then
                   ' The record stores both ends of the association. When the task is the primary
                   ' end, the associated fields take the associated-module columns; otherwise, the
                   ' primary and secondary columns are swapped throughout.
                   If Session("TaskAssociationOrder") = "Primary" Then
                       If IsDBNull(objtaskRS.Fields("AssociatedEAModuleID").Value) = False Then
                           AssociatedID.Text = objtaskRS.Fields("AssociatedEAModuleID").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("EAModule").Value) = False Then
                           ' If FindByText finds no item, it returns Nothing, IndexOf yields -1,
                           ' and the selection is cleared.
                           AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(objtaskRS.Fields("EAModule").Value))
                       End If

                       If IsDBNull(objtaskRS.Fields("PrimaryDescription").Value) = False Then
                           AssociatedDescription.Text = objtaskRS.Fields("PrimaryDescription").Value
                       End If
                       If IsDBNull(objtaskRS.Fields("Description").Value) = False Then
                           Description.Text = objtaskRS.Fields("Description").Value
                       End If
                       If IsDBNull(objtaskRS.Fields("SecondaryDescription").Value) = False Then
                           PrimaryDescription.Text = objtaskRS.Fields("SecondaryDescription").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("EAModuleID").Value) = False Then
                           EAModuleID.Text = objtaskRS.Fields("EAModuleID").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("PrimaryAssociationType").Value) = False Then
                           ' Types are matched by display text, which in the union list is C1.
                           AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(objtaskRS.Fields("PrimaryAssociationType").Value))
                       End If

                       If IsDBNull(objtaskRS.Fields("Status").Value) = False Then
                           Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(objtaskRS.Fields("Status").Value))
                       End If

                   Else
                       If IsDBNull(objtaskRS.Fields("EAModuleID").Value) = False Then
                           AssociatedID.Text = objtaskRS.Fields("EAModuleID").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("AssociatedEAModule").Value) = False Then
                           AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(objtaskRS.Fields("AssociatedEAModule").Value))
                       End If

                       If IsDBNull(objtaskRS.Fields("SecondaryDescription").Value) = False Then
                           AssociatedDescription.Text = objtaskRS.Fields("SecondaryDescription").Value
                       End If
                       If IsDBNull(objtaskRS.Fields("Description").Value) = False Then
                           Description.Text = objtaskRS.Fields("Description").Value
                       End If
                       If IsDBNull(objtaskRS.Fields("PrimaryDescription").Value) = False Then
                           PrimaryDescription.Text = objtaskRS.Fields("PrimaryDescription").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("AssociatedEAModuleID").Value) = False Then
                           EAModuleID.Text = objtaskRS.Fields("AssociatedEAModuleID").Value
                       End If

                       If IsDBNull(objtaskRS.Fields("SecondaryAssociationType").Value) = False Then
                           ' Seen from the secondary end, the secondary type is the one shown as
                           ' this task's type.
                           AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(objtaskRS.Fields("SecondaryAssociationType").Value))
                       End If

                       If IsDBNull(objtaskRS.Fields("Status").Value) = False Then
                           Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(objtaskRS.Fields("Status").Value))
                       End If

                   End If

               End If
               objtaskRS.Close()
               obj = Nothing

               ' The locked association's ID is kept on the page in AssociationDBID.
               AssociationDBID.Text = Session("RecordLockTaskAssociationID")

               ' The button captions switch from adding to modifying and deleting an existing
               ' association.
               AddAssociation.Text = Application("Item")(Session("Language") & " Modify Association")
               DeleteAssociation.Text = Application("Item")(Session("Language") & " Delete Association")

               ' While an existing association is being edited, these buttons and the module
               ' fields cannot be changed.
               Yes.Enabled = False
               No.Enabled = False
               EAModuleID.Enabled = False
               AssociatedEAModule.Enabled = False

           End If

           'Does second bind if form submitted by Modify and Deletes.
           If Page.IsPostBack = True Then
               ' The second grid is bound only on postback, starting from its own saved page
               ' index.
               If Not IsNothing(Session("TaskAssociationsDatagrid2PageIndex")) Then
                   Datagrid2.CurrentPageIndex = Session("TaskAssociationsDatagrid2PageIndex")
               End If
               BindData2()
           End If

           If Page.IsPostBack = False Then
               ' Saved dirty data is restored last, so it is applied after the locked record's
               ' values.
               RestoreDirtyData()
           End If

errorhandler2:
           ' Exit Sub keeps the normal path from falling into the error handler below.
           Exit Sub

errorhandler:
           ' The exception text is kept in the session for Error.aspx, and Err.Clear resets the
           ' error state before the redirect.
           Session.Add("Error", Err.GetException.ToString)
           Err.Clear()
           Response.Redirect("Error.aspx")

       End Sub
#End Region

End Class
