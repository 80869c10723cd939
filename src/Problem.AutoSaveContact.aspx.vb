Imports System.IO
Imports System.Data.OleDb
Imports System.Web.UI

Partial Public Class Problem
    Inherits System.Web.UI.Page

    '*---------------------------------------------------------------------------------
    '*
    '*                              WEB CONTROLS
    '*
    '*---------------------------------------------------------------------------------

    '*---------------------------------------------------------------------------------
    '*
    '*                              SUBROUTINES
    '*
    '*---------------------------------------------------------------------------------
    Public Sub ClearDirtyData()
        ' When Session("Tracing") is "False", any error jumps to PROC_ERR, which only copies the
        ' error text into a local and leaves quietly. With any other value no handler is set, and
        ' errors reach the caller.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' A fresh bizClass instance is made for each call and released right after use.
        ' ClearProblem calls this method near its end, after it has released the lock and reset
        ' the form.
        Dim obj As New bizClass
        'clears any dirty data
        obj.ClearProblemDirtyData()
        obj = Nothing

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim ErrorMessage As String
        ErrorMessage = Err.Description
        GoTo PROC_EXIT
    End Sub
    '*---------------------------------------------------------------------------------
    '*
    '*                              FUNCTIONS
    '*
    '*---------------------------------------------------------------------------------
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Knowledgebase.Click

        'Save Dirty Data to the Session Variables
        SaveDirtyData()

        'Load Search Criteria into Session Variables
        Session.Remove("KBSearchTier1")
        ' Each tier key is removed before it is set, so a blank choice leaves no stale value from
        ' an earlier search. A product whose text is a single space counts as no choice, matching
        ' the blank item the lists start with.
        If Not IsNothing(Product.SelectedItem) AndAlso Not Product.SelectedItem.Text = " " Then
            Session.Add("KBSearchTier1", Product.SelectedItem.Text)
        End If

        Session.Remove("KBSearchTier2")
        ' Version, Platform and Database only need a selected item, so their blank " " entry is
        ' stored as the tier value.
        If Not IsNothing(Version.SelectedItem) Then
            Session.Add("KBSearchTier2", Version.SelectedItem.Text)
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Add("KBSearchTier3", Platform.SelectedItem.Text)
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) Then
            Session.Add("KBSearchTier4", Database.SelectedItem.Text)
        End If

        Session.Remove("KBProblemSearch")
        ' KBProblemSearch is replaced with "True" for the search page to read.
        Session.Add("KBProblemSearch", "True")

        ' SaveDirtyData ran first because the redirect ends the response, so nothing placed after
        ' it would run.
        Response.Redirect("KnowledgebaseSearch.aspx")

    End Sub
    Private Sub AssetLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles AssetLookup.Click

        ' The Tracing check works as in ClearDirtyData, but here the handler shows the error in a
        ' message box.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim lngAssetID As Long
        Dim objEAmodule As Object
        Dim adoRS As ADODB.Recordset

        ' LoginID has its quotes doubled before the permission check. On failure the message text
        ' is read from application state under a key that starts with the session's language.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo PROC_EXIT
        End If

        'Lookup AssetID
        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            ' A blank or whitespace-only asset name does nothing, so there is no lookup and no
            ' redirect.
            If Not Trim(AssetDropDownList.SelectedItem.Text) = "" Then
                adoRS = New ADODB.Recordset
                objEAmodule = CreateObject("EasyAccess.biz")

                ' One row is requested, ordered by AssetID descending, so when several assets
                ' share a name the highest ID wins. For example, matches with IDs 12 and 40 give
                ' 40.
                adoRS = objEAmodule.EAGet("Asset", "AssetID", "Asset = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'", 1, "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If adoRS.EOF = False Then
                    adoRS.MoveFirst()

                    ' lngAssetID keeps its default 0 when no row matches or the ID is null.
                    If Not IsDBNull(adoRS.Fields("AssetID").Value) Then
                        lngAssetID = adoRS.Fields("AssetID").Value
                    End If
                End If

                adoRS.Close()
                objEAmodule = Nothing

                'Add the AssetID  to a Session Variable
                Session.Remove("RecordLockAssetID")
                ' Both lock keys receive the same ID, and this happens even when it is 0.
                Session.Add("RecordLockAssetID", lngAssetID)
                Session.Remove("RecordLockAssetIDTryAndGetLock")
                Session.Add("RecordLockAssetIDTryAndGetLock", lngAssetID)

                Response.Redirect("Asset.aspx")
            End If
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Err.Description is placed inside a client-side VBScript MsgBox, titled with the
        ' session's MsgBoxTitle.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Err.Description & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        GoTo PROC_EXIT
    End Sub
    Private Sub StateZipLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles StateZipLookup.Click

        ' The Contact read permission is checked before the Tracing handler is set, so an error in
        ' this check is never caught here.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo PROC_EXIT
        End If

        Dim strSearchCriteria As String

        'Save Dirty Data to the Session Variables
        SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' The criteria use the state item's Value. AutoSaveContact uses the Text instead.
        If Not IsNothing(State.SelectedItem) AndAlso Not State.SelectedItem.Text = " " Then
            strSearchCriteria = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        End If

        ' Zip is appended with And when a state condition exists. For example, state TX and zip
        ' 75001 give "StateProv = 'TX' And PCode = '75001'".
        If Not Trim(Zip.Text) = "" Then
            If Len(strSearchCriteria) > 0 Then
                strSearchCriteria = strSearchCriteria & " And PCode = '" & _
                    Replace(Zip.Text, "'", "''") & "'"
            Else
                strSearchCriteria = "PCode = '" & _
                    Replace(Zip.Text, "'", "''") & "'"
            End If
        End If

        ' With neither state nor zip, "1=1" matches every contact.
        If Len(strSearchCriteria) < 1 Then
            strSearchCriteria = "1=1"
        End If

        'Load Search Criteria into Session Variable
        Session.Remove("ContactSearchCriteria")
        ' The criteria, lock, highlight and paging keys are reset so that the contact page starts
        ' a new search at its first page.
        Session.Add("ContactSearchCriteria", strSearchCriteria)

        'Remove Record Lock ID if it Exists
        Session.Remove("RecordLockContactID")

        'Remove any Highlighted DataGrid Items
        Session.Remove("HighlightedContactDatagridID")

        'Flag for Paging
        Session.Remove("ContactPageIndex")

        'Redirect to Contact Lookup Page
        Session.Remove("ContactDatagridType")
        ' The contact page is told to list contacts and to use the redirect path rather than an
        ' initial load.
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        ' Under LDAP only the zip is used, as a prefix match, and the state is ignored. For
        ' example, zip 750 gives "(& (postalCode=750*) )", and an empty zip gives postalCode=*.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (postalCode=" & EscapeLdapFilterValue(Zip.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Err.Description & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        GoTo PROC_EXIT
    End Sub
    Private Sub EMailContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EMailContact.Click
        SaveDirtyData()

        Session.Remove("EMailContactEAModule")
        ' The module name "Problem" is handed to the e-mail page through the session.
        Session.Add("EMailContactEAModule", "Problem")

        Response.Redirect("EMailContact.aspx")
    End Sub
    Private Sub PrintIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles PrintIncident.Click

        'report variable declarations
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim tbl As CrystalDecisions.CrystalReports.Engine.Table
        Dim tblLogInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim tblLogInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim connection As New CrystalDecisions.Shared.ConnectionInfo
        Dim exportPath As String
        Dim diskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim parameters As New CrystalDecisions.Shared.ParameterFields
        Dim parameter As New CrystalDecisions.Shared.ParameterField
        Dim discreteParameter As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim reportPath As String

        ' The handler is set after the report objects are declared, so the error path can still
        ' close the report.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' A trailing backslash is ensured, so "C:\Reports" becomes "C:\Reports\" before the file
        ' name is appended.
        If Microsoft.VisualBasic.Right(Session("ReportsURL"), 1) <> "\" Then
            reportPath = Session("ReportsURL") & "\"
        Else
            reportPath = Session("ReportsURL")
        End If

        'Report Path Check #1
        If Not File.Exists(reportPath & "ProblemSummary.rpt") Then
            ' The fallback is a folder named after Session("Version") under the page's own
            ' directory.
            reportPath = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        'Report Path Check #2
        If Not File.Exists(reportPath & "ProblemSummary.rpt") Then
            ' If neither location holds ProblemSummary.rpt, a message is shown and nothing is
            ' exported.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo PROC_EXIT
        End If

        'load the report
        report.Load(reportPath & "ProblemSummary.rpt")

        'if SQL, add database logon info
        If Session("Version") = "MSSQL" Then
            ' Logon details are set only for MSSQL, and the loop applies them to every table in
            ' the report.
            connection.Password = Session("ReportDBLoginIDPassword")
            connection.DatabaseName = Session("ReportDatabase")
            connection.ServerName = Session("ReportServerName")
            connection.UserID = Session("ReportDBLoginID")

            For Each tbl In report.Database.Tables
                tblLogInfo = tbl.LogOnInfo
                tblLogInfo.ConnectionInfo = connection
                tbl.ApplyLogOnInfo(tblLogInfo)
            Next
        End If

        'set the viewer to not show the group tree
        CrystalReportViewer1.DisplayGroupTree = False
        ' The viewer's group tree and toolbar are hidden.
        CrystalReportViewer1.DisplayToolbar = False

        'build path and filename for temp file
        exportPath = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"
        'define and set diskfileoptions
        diskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
        ' The export target is the temp-folder path just built. The GUID in its name keeps
        ' concurrent exports from writing the same file.
        diskOpts.DiskFileName = exportPath

        'set report options
        With report.ExportOptions
            .DestinationOptions = diskOpts
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        '  set parameter fields
        '  fields = # of parameters in the report
        parameter.ParameterFieldName = "ReportProblemID"
        ' The text of ProblemID is the value for the report's only set parameter, ReportProblemID.
        discreteParameter.Value = ProblemID.Text
        parameter.CurrentValues.Add(discreteParameter)
        parameters.Add(parameter)
        report.SetParameterValue("ReportProblemID", discreteParameter)

        'now save .PDF file to disk
        report.Export()
        ' The report is closed and disposed as soon as the PDF is on disk, before the file is
        ' streamed.
        report.Close()
        report.Dispose()

        'deliver .PDF to user
        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"
        ' The response is cleared first, so the body holds only the PDF bytes.
        Response.WriteFile(exportPath)
        ' After the flush, SuppressContent and CompleteRequest stop the page's own markup from
        ' being added after the PDF.
        Response.Flush() : Response.SuppressContent = True : Context.ApplicationInstance.CompleteRequest()

        'delete .PDF from server
        File.Delete(exportPath)

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' On the error path the report is closed and disposed if it exists. Any temp file that was
        ' already written stays on disk.
        If Err.Number <> 0 AndAlso Not report Is Nothing Then report.Close() : report.Dispose()
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Err.Description & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        GoTo PROC_EXIT
    End Sub

    Public Sub AutoSaveContact()
        ' With Tracing "False", errors exit silently. If the contact save succeeded but the group
        ' step then failed, the contact remains without its group membership.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Each slot holds one "Field = 'value'" fragment for EASave. Slots 0 to 4 and 6 to 11 are
        ' filled, and slot 5 stays empty.
        Dim strContactData(0 To 255) As Object
        Dim objEAmodule As Object
        Dim strResponse As String
        Dim strOperatorData(0 To 2) As Object
        Dim strFirstName As String
        Dim strLastName As String
        Dim strPhone As String
        Dim CheckExists As Object

        'Check if the required fields are null.
        If IsNothing(FirstName) Or IsNothing(LastName) Or IsNothing(Phone) Or FirstName.Text = "" Or _
         LastName.Text = "" Or Phone.Text = "" Then
            ' Nothing is saved unless first name, last name and phone are all non-empty.
            Exit Sub
        End If

        'Declare variables
        strFirstName = FirstName.Text
        strLastName = LastName.Text
        strPhone = Phone.Text

        ' Before auto saving check if the contact record already exists.
        objEAmodule = CreateObject("EasyAccess.biz")
        ' The names are passed with quotes doubled, while the phone is passed as typed.
        CheckExists = objEAmodule.checkContactExists(Replace(strFirstName, "'", "''"), Replace(strLastName, "'", "''"), _
        strPhone, Session("LoginType"), Session("LoginID"), Session.SessionID)

        'If record found. Don't Auto Save this Contact. 
        If CheckExists = True Then
            objEAmodule = Nothing
            Exit Sub
        End If
        objEAmodule = Nothing

        'Add data to data array for Contact
        strContactData(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & _
            Trim(Replace(LastName.Text, "'", "''")) _
            & "'"

        'Cannot allow NULL data in the following fields
        If Not IsNothing(FirstName) And Not FirstName.Text = "" Then
            ' Slot 0 joins the trimmed names, so " Ann" and "Lee " give ContactID = 'Ann Lee'.
            ' Each field below still gets a fragment when empty, for example FirstName = ''.
            strContactData(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''")
            strContactData(1) = strContactData(1) & "'"
        Else
            strContactData(1) = "FirstName = '"
            strContactData(1) = strContactData(1) & "'"
        End If

        If Not IsNothing(LastName) And Not LastName.Text = "" Then
            strContactData(2) = "LastName = '" & Replace(LastName.Text, "'", "''")
            strContactData(2) = strContactData(2) & "'"
        Else
            strContactData(2) = "LastName = '"
            strContactData(2) = strContactData(2) & "'"
        End If

        ' The company value is taken from the selected item's text.
        If Not IsNothing(CompanyDropDownList.SelectedItem.Text) And Not CompanyDropDownList.SelectedItem.Text = "" Then
            strContactData(3) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")
            strContactData(3) = strContactData(3) & "'"
        Else
            strContactData(3) = "CompanyName = '"
            strContactData(3) = strContactData(3) & "'"
        End If

        If Not IsNothing(Address) And Not Address.Text = "" Then
            strContactData(4) = "StreetAddress = '" & Replace(Address.Text, "'", "''")
            strContactData(4) = strContactData(4) & "'"
        Else
            strContactData(4) = "StreetAddress = '"
            strContactData(4) = strContactData(4) & "'"
        End If

        If Not IsNothing(City) And Not City.Text = "" Then
            strContactData(6) = "City = '" & Replace(City.Text, "'", "''")
            strContactData(6) = strContactData(6) & "'"
        Else
            strContactData(6) = "City = '"
            strContactData(6) = strContactData(6) & "'"
        End If

        ' State is stored by its text here, unlike the value used by StateZipLookup.
        If Not IsNothing(State) And Not State.SelectedItem.Text = "" Then
            strContactData(7) = "StateProv = '" & Replace(State.SelectedItem.Text, "'", "''")
            strContactData(7) = strContactData(7) & "'"
        Else
            strContactData(7) = "StateProv = '"
            strContactData(7) = strContactData(7) & "'"
        End If

        If Not IsNothing(Zip) And Not Zip.Text = "" Then
            strContactData(8) = "PCode = '" & Replace(Zip.Text, "'", "''")
            strContactData(8) = strContactData(8) & "'"
        Else
            strContactData(8) = "PCode = '"
            strContactData(8) = strContactData(8) & "'"
        End If

        If Not IsNothing(Phone) And Not Phone.Text = "" Then
            strContactData(9) = "Phone = '" & Replace(Phone.Text, "'", "''")
            strContactData(9) = strContactData(9) & "'"
        Else
            strContactData(9) = "Phone = '"
            strContactData(9) = strContactData(9) & "'"
        End If

        If Not IsNothing(EMail) And Not EMail.Text = "" Then
            strContactData(10) = "EMail = '" & Replace(EMail.Text, "'", "''")
            strContactData(10) = strContactData(10) & "'"
        Else
            strContactData(10) = "EMail = '"
            strContactData(10) = strContactData(10) & "'"
        End If

        ' The contact is always created with an empty password literal.
        strContactData(11) = "ContactPassword = ''"

        'Add the Contact
        objEAmodule = CreateObject("EasyAccess.biz")
        ' The filled array is saved to the Contact table with Contact_ID as the key field. The
        ' response is not checked before the group step.
        strResponse = objEAmodule.EASave("Contact", "Contact_ID", strContactData, _
            Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEAmodule = Nothing

        'Add the Contact to the Group
        strOperatorData(0) = 4
        ' The group member name is built from the untrimmed text, so " Ann" and "Lee" give " Ann
        ' Lee", unlike the trimmed ContactID.
        strOperatorData(1) = Replace(FirstName.Text & " " & LastName.Text, "'", "''")
        objEAmodule = CreateObject("EasyAccess.biz")
        ' A new EasyAccess.biz object is created for this call, like each earlier call in this
        ' method.
        strResponse = objEAmodule.saveGroupMember(strOperatorData, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEAmodule = Nothing

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' The error path ends the method with no message to the user.
        Exit Sub
    End Sub
End Class
