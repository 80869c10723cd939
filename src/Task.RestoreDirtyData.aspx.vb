' Puts a task form's saved values back into its controls from session state, then rebuilds the
' company, business unit, site, organization and department lists when the saved choice differs
' from what is shown. Text boxes take the stored strings directly. Each drop-down gets the stored
' value written over the text of its first item. Each location list is filled from rows returned
' by the EAget method of a late-bound COM object. The location blocks run in a fixed order, and
' each narrows its query with a filter string built from the selections above it, so reordering
' them changes which rows come back.
Option Strict Off
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.io
Imports System.Net.Mail

Partial Public Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every block runs only when its session key has been set, so keys that were never stored
    ''' leave their controls as they are.
    ''' </summary>
    Private Sub RestoreDirtyData()
        ' Any runtime error, such as reading SelectedItem on an empty list, jumps to badexit and
        ' skips every step after it without raising an error.
        On Error GoTo badexit
        If Session("Tracing") = "False" Then On Error GoTo badexit
        If Not IsNothing(Session("TaskContactID")) Then
            ' The blank placeholder makes sure index 0 exists before it is selected and its text
            ' replaced. Without it, SelectedItem would be Nothing on an empty list and the
            ' assignment would fail.
            If ContactID.Items.Count < 1 Then
                ContactID.Items.Add(" ")
            End If
            ' The saved value is not matched against existing items. The first item's text is
            ' overwritten instead. With items "A" and "B" and a saved value of "B", the list shows
            ' "B" twice. For a placeholder added here, whose Value was never set, Value reads back
            ' as the new text. Items with an explicit Value keep their old one.
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("TaskContactID")
        End If
        If Not IsNothing(Session("TaskFirstName")) Then
            ' Option Strict Off lets the Object read from Session be assigned to Text through an
            ' implicit string conversion.
            FirstName.Text = Session("TaskFirstName")
        End If
        If Not IsNothing(Session("TaskLastName")) Then
            LastName.Text = Session("TaskLastName")
        End If
        If Not IsNothing(Session("TaskPhone")) Then
            Phone.Text = Session("TaskPhone")
        End If
        If Not IsNothing(Session("TaskEmail")) Then
            EMail.Text = Session("TaskEmail")
        End If
        If Not IsNothing(Session("TaskAddress")) Then
            Address.Text = Session("TaskAddress")
        End If
        If Not IsNothing(Session("TaskCity")) Then
            City.Text = Session("TaskCity")
        End If
        If Not IsNothing(Session("TaskState")) Then
            ' The State list follows the same placeholder-and-overwrite pattern as ContactID. The
            ' drop-down blocks below repeat it.
            If State.Items.Count < 1 Then
                State.Items.Add(" ")
            End If
            State.SelectedIndex = 0
            State.SelectedItem.Text = Session("TaskState")
        End If
        If Not IsNothing(Session("TaskZip")) Then
            Zip.Text = Session("TaskZip")
        End If
        If Not IsNothing(Session("TaskAssets")) Then
            If AssetDropDownList.Items.Count < 1 Then
                AssetDropDownList.Items.Add(" ")
            End If
            AssetDropDownList.SelectedIndex = 0
            AssetDropDownList.SelectedItem.Text = Session("TaskAssets")
        End If
        If Not IsNothing(Session("TaskTaskID")) Then
            ' The task identifier goes back into the DBID text box, not into a list.
            DBID.Text = Session("TaskTaskID")
        End If
        If Not IsNothing(Session("TaskChangeRequestID")) Then
            If ChangeRequestID.Items.Count < 1 Then
                ChangeRequestID.Items.Add(" ")
            End If
            ChangeRequestID.SelectedIndex = 0
            ChangeRequestID.SelectedItem.Text = Session("TaskChangeRequestID")
        End If
        If Not IsNothing(Session("TaskStatus")) Then
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
            End If
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("TaskStatus")
        End If
        If Not IsNothing(Session("TaskSLA")) Then
            If SLA.Items.Count < 1 Then
                SLA.Items.Add(" ")
            End If
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("TaskSLA")
        End If
        If Not IsNothing(Session("TaskSequence")) Then
            Sequence.Text = Session("TaskSequence")
        End If
        If Not IsNothing(Session("TaskSummary")) Then
            Summary.Text = Session("TaskSummary")
        End If
        If Not IsNothing(Session("TaskStatus")) Then
            If Status.Items.Count < 1 Then
                Status.Items.Add(" ")
            End If
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("TaskStatus")
        End If
        If Not IsNothing(Session("TaskTier1")) Then
            ' The four tier keys map to Product, Version, Platform and Database in that order.
            If Product.Items.Count < 1 Then
                Product.Items.Add(" ")
            End If
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("TaskTier1")
        End If
        If Not IsNothing(Session("TaskTier2")) Then
            If Version.Items.Count < 1 Then
                Version.Items.Add(" ")
            End If
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("TaskTier2")
        End If
        If Not IsNothing(Session("TaskTier3")) Then
            If Platform.Items.Count < 1 Then
                Platform.Items.Add(" ")
            End If
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("TaskTier3")
        End If
        If Not IsNothing(Session("TaskTier4")) Then
            If Database.Items.Count < 1 Then
                Database.Items.Add(" ")
            End If
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("TaskTier4")
        End If
        If Not IsNothing(Session("TaskImpact")) Then
            If Impact.Items.Count < 1 Then
                Impact.Items.Add(" ")
            End If
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session("TaskImpact")
        End If
        If Not IsNothing(Session("TaskPriority")) Then
            If Priority.Items.Count < 1 Then
                Priority.Items.Add(" ")
            End If
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("TaskPriority")
        End If
        If Not IsNothing(Session("TaskRisk")) Then
            If Risk.Items.Count < 1 Then
                Risk.Items.Add(" ")
            End If
            Risk.SelectedIndex = 0
            Risk.SelectedItem.Text = Session("TaskRisk")
        End If
        If Not IsNothing(Session("TaskImplementorGroup")) Then
            If ImplementorGroup.Items.Count < 1 Then
                ImplementorGroup.Items.Add(" ")
            End If
            ImplementorGroup.SelectedIndex = 0
            ImplementorGroup.SelectedItem.Text = Session("TaskImplementorGroup")
        End If
        If Not IsNothing(Session("TaskImplementor")) Then
            If Implementor.Items.Count < 1 Then
                Implementor.Items.Add(" ")
            End If
            Implementor.SelectedIndex = 0
            Implementor.SelectedItem.Text = Session("TaskImplementor")
        End If
        If Not IsNothing(Session("TaskImplementorManager")) Then
            If ImplementorManager.Items.Count < 1 Then
                ImplementorManager.Items.Add(" ")
            End If
            ImplementorManager.SelectedIndex = 0
            ImplementorManager.SelectedItem.Text = Session("TaskImplementorManager")
        End If
        If Not IsNothing(Session("TaskCompletionDate")) Then
            CompletionDate.Text = Session("TaskCompletionDate")
        End If
        If Not IsNothing(Session("TaskCompletionType")) Then
            If CompletionType.Items.Count < 1 Then
                CompletionType.Items.Add(" ")
            End If
            CompletionType.SelectedIndex = 0
            CompletionType.SelectedItem.Text = Session("TaskCompletionType")
        End If
        If Not IsNothing(Session("TaskDuration")) Then
            Duration.Text = Session("TaskDuration")
        End If
        If Not IsNothing(Session("TaskStartDate")) Then
            StartDate.Text = Session("TaskStartDate")
        End If
        If Not IsNothing(Session("TaskStatusReason")) Then
            If StatusReason.Items.Count < 1 Then
                StatusReason.Items.Add(" ")
            End If
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session("TaskStatusReason")
        End If
        If Not IsNothing(Session("TaskLastModifiedBy")) Then
            LastModifiedBy.Text = Session("TaskLastModifiedBy")
        End If
        If Not IsNothing(Session("TaskLastModifiedDate")) Then
            LastModifiedDate.Text = Session("TaskLastModifiedDate")
        End If
        If Not IsNothing(Session("TaskSubmitter")) Then
            Submitter.Text = Session("TaskSubmitter")
        End If
        If Not IsNothing(Session("TaskCreateDate")) Then
            CreateDate.Text = Session("TaskCreateDate")
        End If
        ' bizObject is late bound. Each location block below creates a new instance and sets the
        ' variable back to Nothing after its recordset is read.
        Dim bizObject
        Dim iRs1 As ADODB.Recordset = New ADODB.Recordset
        Dim iRs2 As ADODB.Recordset = New ADODB.Recordset
        ' strListQual starts as Nothing. Len treats it as length 0, so the first clause added to
        ' it has no leading "And".
        Dim strListQual As String
        If Not IsNothing(Session("TaskCompany")) Then
            ' The company list is reloaded only when the saved company differs from the displayed
            ' one. If the list has no selected item, this comparison raises an error and control
            ' goes to badexit.
            If Session("TaskCompany") <> CompanyDropDownList.SelectedItem.Text Then
                CompanyDropDownList.Items.Clear()
                ' After Clear, the saved company is added first so it becomes the selected entry
                ' at index 0. A blank choice follows, then every company.
                If Not IsNothing(Session("TaskCompany")) Then CompanyDropDownList.Items.Add(New ListItem(Session("TaskCompany"), Session("TaskCompany")))
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                bizObject = CreateObject("EasyAccess.biz")
                ' The "1=1" condition selects all rows, up to 99999, sorted by CompanyName. The
                ' login type, login ID and session ID are passed to the business object with each
                ' call.
                iRs2 = bizObject.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The EOF test skips the loop for an empty result. The recordset is still closed
                ' afterwards.
                If iRs2.EOF = False Then
                    While Not iRs2.EOF
                        ' Company items carry CompanyID as their value, unlike the lists below,
                        ' which use the name as both text and value.
                        CompanyDropDownList.Items.Add(New ListItem(iRs2.Fields("CompanyName").Value, iRs2.Fields("CompanyID").Value))
                        iRs2.MoveNext()
                    End While
                End If
                iRs2.Close()
                bizObject = Nothing
            End If
        End If
        If Not IsNothing(Session("TaskBusinessUnit")) Then
            ' Unlike the company block, this list is also rebuilt when the saved business unit is
            ' blank, so an empty saved value still reloads the choices.
            If Trim(Session("TaskBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session("TaskBusinessUnit")) = "" Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session("TaskBusinessUnit")) Then BusinessUnit.Items.Add(New ListItem(Session("TaskBusinessUnit"), Session("TaskBusinessUnit")))
                BusinessUnit.Items.Add(New ListItem("", ""))
                ' If the company list has no selected item, strListQual stays empty and the
                ' business object receives an empty condition.
                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    ' The filter comes from the company now selected, which is the saved company
                    ' if the block above rebuilt the list. Single quotes are doubled for the SQL
                    ' literal, so O'Neil becomes 'O''Neil'.
                    If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                        strListQual = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ' A blank company limits business units to rows with no company: CompanyID
                        ' of 0 or null.
                        strListQual = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If
                bizObject = CreateObject("EasyAccess.biz")
                iRs2 = bizObject.EAGet("BusinessUnit", "BusinessUnitName", strListQual, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If iRs2.EOF = False Then
                    While Not iRs2.EOF
                        ' Rows with a null name are skipped, because a ListItem cannot be built
                        ' from DBNull.
                        If Not IsDBNull(iRs2.Fields("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(iRs2.Fields("BusinessUnitName").Value, iRs2.Fields("BusinessUnitName").Value))
                        iRs2.MoveNext()
                    End While
                End If
                iRs2.Close()
                bizObject = Nothing
            End If
        End If
        If Not IsNothing(Session("TaskSite")) Then
            ' The site list follows the same rule as the business unit list: it is rebuilt on a
            ' mismatch or a blank saved value.
            If Trim(Session("TaskSite")) <> Trim(TaskSite.SelectedItem.Text) Or Trim(Session("TaskSite")) = "" Then
                TaskSite.Items.Clear()
                If Not IsNothing(Session("TaskSite")) Then TaskSite.Items.Add(New ListItem(Session("TaskSite"), Session("TaskSite")))
                TaskSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        ' The site filter extends whatever the business unit block left in
                        ' strListQual. With company "Acme" and business unit "East", the condition
                        ' becomes "CompanyName = 'Acme' And BusinessUnitName = 'East'". If the
                        ' business unit block was skipped, strListQual is still empty and the
                        ' clause stands alone.
                        If Len(strListQual) = 0 Then
                            strListQual = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strListQual = strListQual & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                bizObject = CreateObject("EasyAccess.biz")
                ' The query asks only for SiteName, sorted by it, under the accumulated company
                ' and business unit condition.
                iRs2 = bizObject.EAGet("Site", "SiteName", strListQual, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If iRs2.EOF = False Then
                    While Not iRs2.EOF
                        ' Null site names are left out. Each non-null name becomes both the text
                        ' and the value of its item.
                        If Not IsDBNull(iRs2.Fields("SiteName").Value) And Not IsDBNull(iRs2.Fields("SiteName").Value) Then TaskSite.Items.Add(New ListItem(iRs2.Fields("SiteName").Value, iRs2.Fields("SiteName").Value))
                        iRs2.MoveNext()
                    End While
                End If
                iRs2.Close()
                bizObject = Nothing
            End If
        End If
        If Not IsNothing(Session("TaskOrganization")) Then
            ' Organizations are narrowed further by the site now selected, on top of any company
            ' and business unit clauses.
            If Trim(Session("TaskOrganization")) <> Trim(Organization.SelectedItem.Text) Or Trim(Session("TaskOrganization")) = "" Then
                Organization.Items.Clear()
                If Not IsNothing(Session("TaskOrganization")) Then Organization.Items.Add(New ListItem(Session("TaskOrganization"), Session("TaskOrganization")))
                Organization.Items.Add(New ListItem("", ""))
                If Not IsNothing(TaskSite.SelectedItem) Then
                    If Trim(TaskSite.SelectedItem.Text) <> "" Then
                        ' Because strListQual is shared across blocks, skipping an earlier block
                        ' removes its clause. Here only the site clause would remain.
                        If Len(strListQual) = 0 Then
                            strListQual = " SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strListQual = strListQual & " And SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                bizObject = CreateObject("EasyAccess.biz")
                iRs2 = bizObject.EAGet("Organization", "OrganizationName", strListQual, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If iRs2.EOF = False Then
                    While Not iRs2.EOF
                        If Not IsDBNull(iRs2.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(iRs2.Fields("OrganizationName").Value, iRs2.Fields("OrganizationName").Value))
                        iRs2.MoveNext()
                    End While
                End If
                iRs2.Close()
                bizObject = Nothing
            End If
        End If
        If Not IsNothing(Session("TaskDepartment")) Then
            ' Department is the last level. Its condition can hold up to four clauses: company,
            ' business unit, site and organization.
            If Trim(Session("TaskDepartment")) <> Trim(Department.SelectedItem.Text) Or Trim(Session("TaskDepartment")) = "" Then
                Department.Items.Clear()
                If Not IsNothing(Session("TaskDepartment")) Then Department.Items.Add(New ListItem(Session("TaskDepartment"), Session("TaskDepartment")))
                Department.Items.Add(New ListItem("", ""))
                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        If Len(strListQual) = 0 Then
                            ' With all levels selected, the department query condition reads
                            ' "CompanyName = 'Acme' And BusinessUnitName = 'East' And SiteName =
                            ' 'HQ' And OrganizationName = 'Ops'".
                            strListQual = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            strListQual = strListQual & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                bizObject = CreateObject("EasyAccess.biz")
                iRs2 = bizObject.EAGet("Department", "DepartmentName", strListQual, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If iRs2.EOF = False Then
                    While Not iRs2.EOF
                        If Not IsDBNull(iRs2.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(iRs2.Fields("DepartmentName").Value, iRs2.Fields("DepartmentName").Value))
                        iRs2.MoveNext()
                    End While
                End If
                ' Each block closes its recordset before the next call assigns a new one to iRs2.
                iRs2.Close()
                bizObject = Nothing
            End If
        End If
' Normal completion also falls through this label, so reaching it does not by itself mean an error
' occurred.
badexit:
    End Sub
End Class
