' Lets a department detail page switch between an attributes tab and an attachments tab, clear the
' attribute editor, and fill the site and organization dropdowns from a chosen business unit. Each
' tab handler toggles the visibility of both tabs' controls, records the active tab in
' Session("DepartmentDatagridType") and passes that value to BindData. Switching tabs also drops
' the highlighted row and page index kept in session, so the grid opens on a fresh page. Data is
' read through the late-bound EasyAccess.biz object, which returns ADODB recordsets that are
' walked row by row. Errors are trapped only when Session("Tracing") is "False" and are reported
' as a client-side message box.
Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.Web
Imports System.Array
Imports ADODB
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Net.Mail


Partial Public Class Department
    Inherits System.Web.UI.Page

    'Department and attribute variables

    Private Sub AttributesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesButton.Click

        ' The journal editor is hidden and its button re-enabled, so only one tab's editing
        ' controls are on screen at a time.
        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True

        SelectPreDefinedAttributeLabel.Visible = True
        OrLabel.Visible = True
        CreateNewAttributeLabel.Visible = True
        AttributesList.Visible = True
        ValuesList.Visible = True
        AttributeValue.Visible = True
        Attribute.Visible = True
        SaveAttribute.Visible = True
        SaveAttribute.Enabled = True
        ClearAttribute.Visible = True
        DeleteAttribute.Visible = True
        DeleteAttributeYes.Visible = True
        DeleteAttributeNo.Visible = True
        ValueLabel1.Visible = True
        ValueLabel2.Visible = True

        ' The active tab's button is disabled and the other tab buttons are enabled, so the
        ' buttons show which tab is current.
        AttributesButton.Enabled = False

        ' The grid type must be stored before BindData reads it back. Clearing the highlight and
        ' page index stops a row or page from the previous tab carrying over.
        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Attributes")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")

        BindData(Session("DepartmentDatagridType"))

        FileInput.Visible = False
        AddAttachment.Visible = False
        DeleteAttachment.Visible = False
        DeleteYes.Visible = False
        DeleteNo.Visible = False
        ShowAttachment.Visible = False
        SaveToDisk.Visible = False
        AttachmentComments.Visible = False
        AttachmentComment.Visible = False

        Attachments.Enabled = True

    End Sub

    ''' <summary>
    ''' Mirrors AttributesButton_Click with the visibility reversed, and resets the same session
    ''' keys in the same order before rebinding.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click

        JournalEntry.Visible = False
        SaveJournal.Visible = False
        DeleteJournalEntry.Visible = False
        DeleteJournalEntryYes.Visible = False
        DeleteJournalEntryNo.Visible = False
        JournalEntriesButton.Enabled = True

        SelectPreDefinedAttributeLabel.Visible = False
        OrLabel.Visible = False
        CreateNewAttributeLabel.Visible = False
        AttributesList.Visible = False
        ValuesList.Visible = False
        AttributeValue.Visible = False
        Attribute.Visible = False
        SaveAttribute.Visible = False
        ClearAttribute.Visible = False
        DeleteAttribute.Visible = False
        DeleteAttributeYes.Visible = False
        DeleteAttributeNo.Visible = False
        ValueLabel1.Visible = False
        ValueLabel2.Visible = False

        AttributesButton.Enabled = True

        FileInput.Visible = True
        AddAttachment.Visible = True
        DeleteAttachment.Visible = True
        DeleteYes.Visible = True
        DeleteNo.Visible = True
        ShowAttachment.Visible = True
        SaveToDisk.Visible = True
        AttachmentComments.Visible = True
        AttachmentComment.Visible = True

        Attachments.Enabled = False

        Session.Remove("DepartmentDatagridType")
        Session.Add("DepartmentDatagridType", "Attachments")
        Session.Remove("HighlightedDepartmentDatagridID")
        Session.Remove("DepartmentPageIndex")

        BindData(Session("DepartmentDatagridType"))

    End Sub


    ''' <summary>
    ''' Returns the attribute editor to its empty "new attribute" state, forgets the editing state
    ''' held in session, reloads the predefined names and rebinds the grid.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click

        'Instantiate recordset
        Dim objrecordset As New ADODB.Recordset
        Dim objemails As Object

        'Handle error
        If Session("Tracing") = "False" Then
            ' With tracing on, no handler is set, so errors surface unhandled instead of as a
            ' message box.
            On Error GoTo ErrorHandler
        End If


        AttributesList.Items.Clear()
        Attribute.Text = ""
        AttributeValue.Text = ""
        ValuesList.Items.Clear()

        Session.Remove("DepartmentAttribute")
        Session.Remove("DepartmentValuesList")
        Session.Remove("DepartmentAttributesList")
        Session.Remove("DepartmentAttributeValue")

        Session.Remove("DepartmentPageIndex")

        Session.Remove("HighlightedDepartmentDatagridID")

        ' AttributesList was emptied just above, so this branch always runs. The blank first item
        ' serves as the no-selection entry ahead of the loaded names.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")

            'Create instance of the data access object.
            objemails = Microsoft.VisualBasic.CreateObject("EasyAccess.biz")

            'Instantiate an instance of the class contained within the object
            'and execute its function.
            objrecordset = objemails.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Data found
            If objrecordset.EOF = False Then

                ' Each distinct predefined name becomes both the text and the value of its list
                ' item, in ascending order.
                objrecordset.MoveFirst()

                Do While objrecordset.EOF <> True

                    'Add item
                    AttributesList.Items.Add(New ListItem(CStr(objrecordset.Fields("AttributeName").Value), CStr(objrecordset.Fields("AttributeName").Value)))

                    'Retrieve next row
                    objrecordset.MoveNext()

                Loop

            End If

            ' On the normal path the recordset is closed here. The error handler closes it only if
            ' it is still open.
            objrecordset.Close()

            objemails = Nothing

        End If

        ' ValuesList was also emptied above, so it always ends up with a single empty item.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' Captions return to their save/delete form, and delete is disabled because no attribute
        ' is selected after clearing.
        SaveAttribute.Text = "Save Attribute"
        DeleteAttribute.Text = "Delete Attribute"
        DeleteAttribute.Enabled = False

        BindData(Session("DepartmentDatagridType"))

        Exit Sub

        'Error handling code
ErrorHandler:
        ' The state check avoids closing a recordset that is already closed, for example when the
        ' error comes after the normal Close.
        If Not objrecordset Is Nothing AndAlso objrecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then objrecordset.Close()
        objemails = Nothing
        ' The failure is reported by writing a VBScript MsgBox block into the ErrorMessage
        ' control, titled from Session("MsgBoxTitle").
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Attribute could not be cleared. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Only navigates away. No session state is changed.
    ''' </summary>
    Private Sub ContactConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds SiteDropDown from the sites of the chosen business unit. It then rebuilds
    ''' OrganizationDropDown from that unit's organizations whose SiteID is 0.
    ''' </summary>
    Private Sub BusinessUnitDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitDropDown.SelectedIndexChanged

        Dim objemails As Object
        Dim objrecordset As New ADODB.Recordset
        Dim intI As Object
        Dim strSelect As String
        Dim intBusinessUnit As String

        'Handle error
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'initialize objects
        objemails = Nothing
        ' intI counts only the rows actually added, so Items(intI) is always the item just
        ' appended after the placeholder at index 0.
        intI = 0

        'Make sure the user is logged in
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim lngBusinessUnit As Long
        ' A value that does not parse as a Long ends the handler and leaves both dependent
        ' dropdowns untouched. For example, "12" parses to 12, is formatted back as "12", and is
        ' placed in the filters as "BusinessUnitID = 12".
        If Not Long.TryParse(BusinessUnitDropDown.SelectedItem.Value, lngBusinessUnit) Then
            Exit Sub
        End If
        intBusinessUnit = lngBusinessUnit.ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' Under Option Strict Off the string is compared numerically, so "0" exits here and the
        ' site and organization lists keep their previous items.
        If intBusinessUnit = 0 Then
            Exit Sub
        End If

        'Clear the site dropdown
        If Not IsNothing(BusinessUnitDropDown.SelectedItem) And intBusinessUnit <> 0 Then
            strSelect = ""
            SiteDropDown.Items.Clear()
            ' The placeholder item has text " " and value 0, so a blank site choice carries ID 0.
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0

            ' Begin populating site dropdown based on the businessunit selected 
            intI = 0

            'Create instance of the data access object.
            objemails = CreateObject("EasyAccess.biz")

            'Instantiate an instance of the class contained within the object and execute its function.
            objrecordset = objemails.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & intBusinessUnit, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Data found
            If objrecordset.EOF = False Then

                objrecordset.MoveFirst()

                Do While objrecordset.EOF <> True

                    ' A row with a null SiteName is skipped without incrementing intI, so the
                    ' indexes stay aligned. For example, rows with names A, null and B end up at
                    ' indexes 1 and 2.
                    If IsDBNull(objrecordset.Fields("SiteName").Value) = False Then

                        intI = intI + 1

                        SiteDropDown.Items.Add(objrecordset.Fields("SiteName").Value)
                        SiteDropDown.Items(intI).Text = objrecordset.Fields("SiteName").Value
                        SiteDropDown.Items(intI).Value = objrecordset.Fields("SiteID").Value

                    End If

                    'Retrieve next row
                    objrecordset.MoveNext()

                Loop

            End If

            ' The object reference is released after each query, and a new one is created for the
            ' organization lookup.
            objrecordset.Close()

            objemails = Nothing
        End If

        'Clear the organization dropdown
        OrganizationDropDown.Items.Clear()
        ' The organization list is rebuilt on every successful pass with the same placeholder
        ' pattern. The "SiteID = 0" filter limits it to organizations not tied to a site.
        OrganizationDropDown.Items.Add(" ")
        OrganizationDropDown.Items(0).Text = " "
        OrganizationDropDown.Items(0).Value = 0

        intI = 0

        'Create instance of the data access object.
        objemails = CreateObject("EasyAccess.biz")

        'Instantiate an instance of the class contained within the object and execute its function.
        objrecordset = objemails.EAGet("Organization", "OrganizationID, OrganizationName", "BusinessUnitID = " & intBusinessUnit & " and SiteID = 0", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Data found
        If objrecordset.EOF = False Then

            objrecordset.MoveFirst()

            Do While objrecordset.EOF <> True

                ' Null names are skipped the same way as in the site loop, keeping intI matched to
                ' the last added item.
                If IsDBNull(objrecordset.Fields("OrganizationName").Value) = False Then

                    intI = intI + 1

                    OrganizationDropDown.Items.Add(objrecordset.Fields("OrganizationName").Value)
                    OrganizationDropDown.Items(intI).Text = objrecordset.Fields("OrganizationName").Value
                    OrganizationDropDown.Items(intI).Value = objrecordset.Fields("OrganizationID").Value

                End If

                'Retrieve next row
                objrecordset.MoveNext()

            Loop

        End If

        objrecordset.Close()

        objemails = Nothing

        Exit Sub

        'Error handler
ErrorHandler:
        ' A trapped error releases the recordset and is shown; the dropdowns may be only partly
        ' filled.
        If Not objrecordset Is Nothing AndAlso objrecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then objrecordset.Close()
        objemails = Nothing
        ' Response.Redirect for an expired login ends the request by aborting the thread. That
        ' abort is not reported as a list-loading failure.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Site and Organization lists could not be loaded. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Only navigates away to the help console.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
