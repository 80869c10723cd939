Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.IO
Imports System.Configuration.ConfigurationManager
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Incident
    Inherits System.Web.UI.Page


#Region " Custom Code "
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim Biz As New bizClass
        Biz.ClearIncidentDirtyData()
        Biz = Nothing

        ErrorHandler:
    End Sub

#End Region

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Save the Incident Record so options are reloaded correctly when returning from Knowledgebase
        SaveDirtyData()

        'Add the Tier Session Variables so they can be checked on the Knowledgebase Search page
        Session.Remove("KBSearchTier1")
        'If Tier 1 is selected add it to the session
        If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Text <> " " Then Session.Add("KBSearchTier1", Product.SelectedItem.Text)
        Session.Remove("KBSearchTier2")
        'If Tier 2 is selected add it to the session
        If Not IsNothing(Version.SelectedItem) Then Session.Add("KBSearchTier2", Version.SelectedItem.Text)
        Session.Remove("KBSearchTier3")
        'If Tier 3 is selected add it to the session
        If Not IsNothing(Platform.SelectedItem) Then Session.Add("KBSearchTier3", Platform.SelectedItem.Text)
        Session.Remove("KBSearchTier4")
        'If Tier 4 is selected add it to the session
        If Not IsNothing(Database.SelectedItem) Then Session.Add("KBSearchTier4", Database.SelectedItem.Text)

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        'Response redirect to the Knowledgebase Search page
        Response.Redirect("KnowledgebaseSearch.aspx")

        'Error trap for this process
ErrorHandler:

    End Sub

    Private Sub AssetLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim Biz As Object
        Dim oDSRaw As DataSet
        Dim oDR As DataRow
        Dim AssetID As Long

            'Test for Permission to view the Asset Section
            Dim CheckPermissionsFlag As Boolean
            CheckPermissionsFlag = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
            If CheckPermissionsFlag = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            'Make sure an asset is selected before processing the Asset Lookup Request
            If Not IsNothing(AssetDropDownList.SelectedItem) AndAlso Not Trim(AssetDropDownList.SelectedItem.Text) = "" Then
                'Get the Asset Information for the Selected Asset
                Biz = CreateObject("BizClass.NET")
                oDSRaw = Biz.EAGet("Asset", "AssetID", "Asset = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'", 1, "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                oDR = oDSRaw.Tables(0).Rows(0)
                If Not IsDBNull(oDR("AssetID").ToString) Then AssetID = CLng(oDR("AssetID").ToString)
                'Cleanup the Dataset
                oDSRaw.Dispose()
                Biz = Nothing
                'Add the Asset ID to the two Session Variables used to Lock and Get Lock on the Asset record
                Session.Remove("RecordLockAssetID")
                Session.Add("RecordLockAssetID", AssetID)

                Session.Remove("RecordLockAssetIDTryAndGetLock")
                'Add the Asset ID to the session which will be tested and used as it is VBScript Root msgbox on Attempting a Lock
                Session.Add("RecordLockAssetIDTryAndGetLock", AssetID)

                'Response redirect to Asset Module
                Response.Redirect("Asset.aspx")
            End If

        'Error Trap for this Procedure
ErrorHandler:
    End Sub

    Private Sub StateZipLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StateZipLookup.Click

        Dim SearchCriteria As String

        'Save the Incident Record so options are reloaded correctly when returning from Contact
        SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Adds the StateProv to the Search Criteria string if not set to selection
        If Not IsNothing(State.SelectedItem) AndAlso State.SelectedItem.Text <> " " Then
            SearchCriteria = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        End If
        'Adds the Zip to the Search Criteria string if not set to selection
        If Not Trim(Zip.Text) = "" Then
            If Len(SearchCriteria) > 0 Then
                SearchCriteria = SearchCriteria & " And PCode = '" & Replace(Zip.Text, "'", "''") & "'"
            Else
                SearchCriteria = "PCode = '" & Replace(Zip.Text, "'", "''") & "'"
            End If
        End If

        'Confirm that the search criteria has been set and set to 1 = 1 if not set
        If Len(SearchCriteria) < 1 Then SearchCriteria = "1=1"

        'Remove and reset the Record Lock Session Variables to ensure that a new record is retrieved and that it is locked correctly
        Session.Remove("RecordLockContactID")

        'Remove and Reset the Highlighted Contact Datagrid Session Variable
        Session.Remove("HighlightedContactDatagridID")

        'Remove and Reset the Contact datagrid Page Index used to remember pagination in the datagrid
        Session.Remove("ContactPageIndex")

        'Set the SQL WHERE Clause that will be passed from the Incident Datagrid in BlMnt.LPL
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")

        'Sets Session used to redirect upon completion of the Contact Datagrid
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        'Sets Session with search criteria used to retrieve Contacts
        Session.Remove("ContactSearchCriteria")
        Session.Add("ContactSearchCriteria", SearchCriteria)

        'Sets Session used to determine whether or not to load the full Contact List on Initial Request
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        'Test whether the LDAP Process is Enabled and if it is Response redirect to LDAP Contacts Directly
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            'State Address Search
            Session.Add("LDAPContactSearchCriteria", "(& (postalCode=" & EscapeLdapFilterValue(Zip.Text) & "*) )")
            'Response redirect to LDAP Contact Page
            Response.Redirect("LDAPContact.aspx")
        Else
            'Response redirect to the Contact
            Response.Redirect("Contact.aspx")
        End If

        'Error trap for this process
ErrorHandler:
    End Sub

    Private Sub EMailContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EMailContact.Click


        SaveDirtyData()

        'Remove the previously existing EAModule variable used by the bizMail function
        Session.Remove("EMailContactEAModule")
        'Add the EAModule variable used by the bizMail function
        Session.Add("EMailContactEAModule", "Incident")

        'Response redirect to the E-Mail Contact Page
        Response.Redirect("EMailContact.aspx")

    End Sub

    Private Sub PrintIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintIncident.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Declare Crystal Report Variables

        Dim CrystalReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim Table As CrystalDecisions.CrystalReports.Engine.Table
        Dim TableLogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim TableLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim CrystalConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim CrystalTables As CrystalDecisions.CrystalReports.Engine.Tables

        Dim ReportURL As String
        Dim exportOptions As CrystalDecisions.Shared.ExportOptions
        Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim CrystalTempFileNamePath As String
        Dim CrystalReportFields As CrystalDecisions.[Shared].ParameterFields
        Dim CrystalReportField As CrystalDecisions.[Shared].ParameterField
        Dim CrystalReportFieldValue As ParameterDiscreteValue

        '' '' Set the Parameter Value to the Table ID and Pass the Parameter in the URL OR to a session variable

        CrystalReportFieldValue = New ParameterDiscreteValue
        CrystalReportFields = New ParameterFields
        CrystalReportField = New ParameterField

        ' Add the Report Path to the Report Name if the Report Path does not have a Trailing \ then add the \
        If Not Right(Session("ReportsURL"), 1) = "\" Then
            ReportURL = Session("ReportsURL") & "\"
        Else
            ReportURL = Session("ReportsURL")
        End If

        ' Test for the .rpt file based on the ReportsURL Path (and trailing \ added above) and if it does not exist use the relative virtual root Path for the Local Machine
        If Not File.Exists(ReportURL & "IncidentSummary.rpt") Then
            ReportURL = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        ' Test for the .rpt file based on the relative virtual root Path for the Language Directory
        If Not File.Exists(ReportURL & "IncidentSummary.rpt") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Load the report from file
        CrystalReport.Load(ReportURL & "IncidentSummary.rpt")

        'Try to set the report logon setting
        'Again, could have been done better with subroutine.
        If Not Session("Version") = "MSSQL" Then GoTo DatabaseSkip

        CrystalConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        CrystalConnectionInfo.DatabaseName = Session("ReportDatabase")
        CrystalConnectionInfo.ServerName = Session("ReportServerName")
        CrystalConnectionInfo.UserID = Session("ReportDBLoginID")

        CrystalTables = CrystalReport.Database.Tables
        For Each Table In CrystalTables
            TableLogOnInfo = Table.LogOnInfo
            TableLogOnInfo.ConnectionInfo = CrystalConnectionInfo
            Table.ApplyLogOnInfo(TableLogOnInfo)
        Next

DatabaseSkip:

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        ' Export Options reassigning from above to an Export Destination Type PDF
        CrystalTempFileNamePath = Environ$("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"  'Temp
        DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions()
        DiskOpts.DiskFileName = CrystalTempFileNamePath
        exportOptions = CrystalReport.ExportOptions

        With exportOptions
            .DestinationOptions = DiskOpts
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        ' Pass the Table ID to the Report by setting the first Parameter and adding this first parameter to the ParameterFields Collection
        CrystalReportField.ParameterFieldName = "ReportIncidentID"
        CrystalReportFieldValue.Value = IncidentID.Text
        CrystalReportField.CurrentValues.Add(CrystalReportFieldValue)
        CrystalReportFields.Add(CrystalReportField)
        CrystalReport.SetParameterValue("ReportIncidentID", CrystalReportFieldValue)

        CrystalReport.Export()

        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/pdf"

        'load the PDF file we created
        Response.WriteFile(CrystalTempFileNamePath)
        Response.Flush() : Response.SuppressContent = True

        'Response.End raises an exception.  And no place to trap it.
        'close response stream
        'delete the temporary file
        System.IO.File.Delete(CrystalTempFileNamePath)
        Response.End()

        ' Error Trap for this Procedure. The abort raised by Response.End lands here too, so the
        ' report is closed after the download as well as after an error.
ErrorHandler:
        CrystalReport.Close()
        CrystalReport.Dispose()

    End Sub


    Public Sub AutoSaveContact()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim Biz As Object
        Dim aContact(255) As Object
        Dim oDSContact As DataSet
        Dim ContactFirstName As String
        Dim ContactLastName As String
        Dim ContactPhone As String
        Dim aContactCriteria(2) As Object
        Dim eResultIncident As String

        '**************************************
        '* Auto Save the Contact Record
        '**************************************
        If (IsNothing(FirstName) = True) Or (IsNothing(LastName) = True) Or (IsNothing(Phone) = True) Or (FirstName.Text = "") Or (LastName.Text = "") Or (Phone.Text = "") Then Exit Sub

        'Add the Contact Fields if not already assigned from a previous incident record
        'Set the FirstName, LastName and Phone Values for the Dataset Evaluation
        ContactFirstName = FirstName.Text
        ContactLastName = LastName.Text
        ContactPhone = Phone.Text
        'Create the Biz class and look up the Contact
        Biz = CreateObject("BizClass.NET")
        oDSContact = Biz.EAGet("Contact", "ContactID", "FirstName = '" & Trim(Replace(ContactFirstName, "'", "''")) & "' And LastName = '" & Trim(Replace(ContactLastName, "'", "''")) & "' And Phone = '" & Trim(Replace(ContactPhone, "'", "''")) & "'", 1, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        'If there are Contact Record(s) returned by this Select then Exit the Procedure and Return to the main Sub
        If oDSContact.Tables(0).Rows.Count > 0 Then
            'Cleanup the Record Set
            oDSContact.Dispose()
            'Cleanup the Biz Object
            Biz = Nothing
            Exit Sub
        End If
        'Cleanup the Biz Object
        Biz = Nothing
        'IF the Contact.ContactID is populated then use that formula to populate the Consolidated Contact Field
        If Trim(ContactID.SelectedItem.Text) <> "" Then
            aContact(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Text, "'", "''") & "'"
        Else
            aContact(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        End If
        'SET the Contact.FirstName
        If Not IsNothing(FirstName) And FirstName.Text <> "" Then
            aContact(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        Else
            aContact(1) = "FirstName = ''"
        End If
        'SET the Contact.LastName
        If Not IsNothing(LastName) And LastName.Text <> "" Then
            aContact(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        Else
            aContact(2) = "LastName = ''"
        End If
        'SET the Contact.CompanyName field
        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso CompanyDropDownList.SelectedItem.Text <> "" Then
            aContact(3) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        Else
            aContact(3) = "CompanyName = ''"
        End If
        'SET the Contact.Address field
        If Not IsNothing(Address) And Address.Text <> "" Then
            aContact(4) = "StreetAddress = '" & Replace(Address.Text, "'", "''") & "'"
        Else
            aContact(4) = "StreetAddress = ''"
        End If
        'SET the Contact.City field
        If Not IsNothing(City) And City.Text <> "" Then
            aContact(6) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Else
            aContact(6) = "City = ''"
        End If
        'SET the Contact.State field
        If Not IsNothing(State) And State.SelectedItem.Text <> "" Then
            aContact(7) = "StateProv = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
        Else
            aContact(7) = "StateProv = ''"
        End If
        'SET the Contact.Zip field
        If Not IsNothing(Zip) And Zip.Text <> "" Then
            aContact(8) = "PCode = '" & Replace(Zip.Text, "'", "''") & "'"
        Else
            aContact(8) = "PCode = ''"
        End If
        'SET the Contact.Phone field
        If Not IsNothing(Phone) And Phone.Text <> "" Then
            aContact(9) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            aContact(9) = "Phone = ''"
        End If
        'SET the Contact.EMail field
        If Not IsNothing(EMail) And EMail.Text <> "" Then
            aContact(10) = "EMail = '" & Replace(EMail.Text, "'", "''") & "'"
        Else
            aContact(10) = "EMail = ''"
        End If
        'SET the Contact.Password
        aContact(11) = "ContactPassword = ''"

        'Instantiate the Biz.NET Class and Call the Save Process
        Biz = CreateObject("BizClass.NET")
        'Call the Insert or Update Process and return Result
        eResultIncident = Biz.EASave("Contact", "Contact_ID", aContact, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Cleanup the Biz Object
        Biz = Nothing

        '****************************************
        '* Check for the Contact in the GroupMembers table
        '* to see if it needs to be set to Not Approved
        '****************************************
        'Set the Contact Criteria Values
        aContactCriteria(0) = 4
        If Trim(ContactID.SelectedItem.Text) <> "" Then
            aContactCriteria(1) = Trim(ContactID.SelectedItem.Text)
        Else
            aContactCriteria(1) = Trim(FirstName.Text) & " " & Trim(LastName.Text)
        End If

        Biz = CreateObject("BizClass.NET")
        eResultIncident = Biz.EASQL("Insert into GroupMembers values (4, '" & Replace(aContactCriteria(1), "'", "''") & "')", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz = Nothing

        '****************************************
        '* Now set the Incident ContactID and EAID to the
        '* values assigned on the Contact Record
        '****************************************
        Biz = CreateObject("BizClass.NET")
        eResultIncident = Biz.EASQL("Update Incident Set ContactID = '" & Replace(aContactCriteria(1), "'", "''") & "' where IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        Biz = Nothing

        'Error Trap for this Procedure
        ErrorHandler:

    End Sub


End Class
