Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Net.Mail
Imports Microsoft.VisualBasic
Imports ADODB
Imports Config = System.Configuration.ConfigurationManager

Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copies the "Problem"-prefixed session entries back into the page controls, then rebuilds the
    ''' company, business unit, site, organization and department lists by querying the
    ''' EasyAccess.biz object. Each of those levels is filtered by the selections above it. Text
    ''' boxes and check boxes are set directly, while most single lists get their first item
    ''' relabelled instead of having a matching item selected. A key absent from session leaves its
    ''' control as it is.
    ''' </summary>
    Public Sub RestoreDirtyData()
        ' Shared WHERE text for the cascading queries below. Each level appends its condition to
        ' whatever earlier levels left here, and the variable stays Nothing until one of the
        ' blocks assigns it.
        Dim WhereQueryLoc As String

        ' The handler is installed only when Tracing equals "False". If the entry is missing or
        ' holds anything else, runtime errors propagate to the caller; with the handler on, the
        ' first error jumps straight to PageError.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        'Restore the Form variables saved before the error occured.

        If Not IsNothing(Session.Item("ProblemYesReproduce")) Then
            ' The stored value is compared with the string "True", and any other stored value
            ' unchecks the box.
            If Session.Item("ProblemYesReproduce") = "True" Then
                YesReproduce.Checked = True
            Else
                YesReproduce.Checked = False
            End If
        End If

        ' This box is restored independently of YesReproduce, so both boxes can end up checked if
        ' both saved entries say so.
        If Not IsNothing(Session.Item("ProblemNoReproduce")) Then
            If Session.Item("ProblemNoReproduce") = "True" Then
                NoReproduce.Checked = True
            Else
                NoReproduce.Checked = False
            End If
        End If

        ' The saved text is written into the Text of item 0 rather than selecting a matching item,
        ' and that item's Value is left unchanged. For example, with items Low/1 and High/2 and a
        ' saved value of "High", item 0 becomes High/1 while item 1 stays High/2. An empty list
        ' first gets a single " " item so that index 0 exists.
        If Not IsNothing(Session.Item("ProblemContactID")) Then
            If ContactID.Items.Count < 1 Then ContactID.Items.Add(" ")
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session.Item("ProblemContactID")
        End If

        ' A saved empty string still passes the IsNothing test and blanks the box.
        If Not IsNothing(Session.Item("ProblemFirstName")) Then FirstName.Text = Session.Item("ProblemFirstName")

        If Not IsNothing(Session.Item("ProblemLastName")) Then LastName.Text = Session.Item("ProblemLastName")

        If Not IsNothing(Session.Item("ProblemPhone")) Then Phone.Text = Session.Item("ProblemPhone")

        If Not IsNothing(Session.Item("ProblemEMail")) Then EMail.Text = Session.Item("ProblemEMail")

        If Not IsNothing(Session.Item("ProblemAddress")) Then Address.Text = Session.Item("ProblemAddress")

        If Not IsNothing(Session.Item("ProblemCity")) Then City.Text = Session.Item("ProblemCity")

        ' Unlike the lists around it, State gets no placeholder item, so it must already have a
        ' selected item. Otherwise reading SelectedItem raises an error, which is handled as
        ' described at the top.
        If Not IsNothing(Session.Item("ProblemState")) Then State.SelectedItem.Text = Session.Item("ProblemState")

        If Not IsNothing(Session.Item("ProblemZip")) Then Zip.Text = Session.Item("ProblemZip")

        If Not IsNothing(Session.Item("ProblemSummary")) Then Summary.Text = Session.Item("ProblemSummary")

        ' This block and every list block down to VendorSLA follow the same pattern as ContactID:
        ' add a placeholder if empty, select index 0, and overwrite that item's text.
        If Not IsNothing(Session.Item("ProblemPriority")) Then
            If Priority.Items.Count < 1 Then Priority.Items.Add(" ")
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session.Item("ProblemPriority")
        End If

        If Not IsNothing(Session.Item("ProblemStatus")) Then
            If Status.Items.Count < 1 Then Status.Items.Add(" ")
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session.Item("ProblemStatus")
        End If

        If Not IsNothing(Session.Item("ProblemSLA")) Then
            If SLA.Items.Count < 1 Then SLA.Items.Add(" ")
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session.Item("ProblemSLA")
        End If

        If Not IsNothing(Session.Item("ProblemProduct")) Then
            If Product.Items.Count < 1 Then Product.Items.Add(" ")
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session.Item("ProblemProduct")
        End If

        If Not IsNothing(Session.Item("ProblemVersion")) Then
            If Version.Items.Count < 1 Then Version.Items.Add(" ")
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session.Item("ProblemVersion")
        End If

        If Not IsNothing(Session.Item("ProblemPlatform")) Then
            If Platform.Items.Count < 1 Then Platform.Items.Add(" ")
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session.Item("ProblemPlatform")
        End If

        If Not IsNothing(Session.Item("ProblemDatabase")) Then
            If Database.Items.Count < 1 Then Database.Items.Add(" ")
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session.Item("ProblemDatabase")
        End If

        If Not IsNothing(Session.Item("ProblemAssignedToGroup")) Then
            If AssignedToGroup.Items.Count < 1 Then AssignedToGroup.Items.Add(" ")
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session.Item("ProblemAssignedToGroup")
        End If

        If Not IsNothing(Session.Item("ProblemAssignedTo")) Then
            If AssignedTo.Items.Count < 1 Then AssignedTo.Items.Add(" ")
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session.Item("ProblemAssignedTo")
        End If

        If Not IsNothing(Session.Item("ProblemImpact")) Then
            If Impact.Items.Count < 1 Then Impact.Items.Add(" ")
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session.Item("ProblemImpact")
        End If

        If Not IsNothing(Session.Item("ProblemUrgency")) Then
            If Urgency.Items.Count < 1 Then Urgency.Items.Add(" ")
            Urgency.SelectedIndex = 0
            Urgency.SelectedItem.Text = Session.Item("ProblemUrgency")
        End If

        If Not IsNothing(Session.Item("ProblemDriver")) Then
            If ProblemDriver.Items.Count < 1 Then ProblemDriver.Items.Add(" ")
            ProblemDriver.SelectedIndex = 0
            ProblemDriver.SelectedItem.Text = Session.Item("ProblemDriver")
        End If

        If Not IsNothing(Session.Item("ProblemProblemManager")) Then
            If ProblemManager.Items.Count < 1 Then ProblemManager.Items.Add(" ")
            ProblemManager.SelectedIndex = 0
            ProblemManager.SelectedItem.Text = Session.Item("ProblemProblemManager")
        End If

        If Not IsNothing(Session.Item("ProblemAssets")) Then
            If AssetDropDownList.Items.Count < 1 Then AssetDropDownList.Items.Add(" ")
            AssetDropDownList.SelectedIndex = 0
            AssetDropDownList.SelectedItem.Text = Session.Item("ProblemAssets")
        End If

        If Not IsNothing(Session.Item("ProblemDepartment")) Then
            If Department.Items.Count < 1 Then Department.Items.Add(" ")
            Department.SelectedIndex = 0
            Department.SelectedItem.Text = Session.Item("ProblemDepartment")
        End If

        If Not IsNothing(Session.Item("ProblemStatusReason")) Then
            If StatusReason.Items.Count < 1 Then StatusReason.Items.Add(" ")
            StatusReason.SelectedIndex = 0
            StatusReason.SelectedItem.Text = Session.Item("ProblemStatusReason")
        End If

        If Not IsNothing(Session.Item("ProblemVendorSLA")) Then
            If VendorSLA.Items.Count < 1 Then VendorSLA.Items.Add(" ")
            VendorSLA.SelectedIndex = 0
            VendorSLA.SelectedItem.Text = Session.Item("ProblemVendorSLA")
        End If

        ' The audit, date, ID and vendor fields are restored as raw text, with no parsing or date
        ' validation.
        If Not IsNothing(Session.Item("ProblemLastModifiedBy")) Then LastModifiedBy.Text = Session.Item("ProblemLastModifiedBy")

        If Not IsNothing(Session.Item("ProblemLastModifiedDate")) Then LastModifiedDate.Text = Session.Item("ProblemLastModifiedDate")

        If Not IsNothing(Session.Item("ProblemSubmitter")) Then Submitter.Text = Session.Item("ProblemSubmitter")

        If Not IsNothing(Session.Item("ProblemCreateDate")) Then CreateDate.Text = Session.Item("ProblemCreateDate")

        If Not IsNothing(Session.Item("ProblemTargetResolutionDate")) Then TargetResolutionDate.Text = Session.Item("ProblemTargetResolutionDate")

        If Not IsNothing(Session.Item("ProblemAssignedDate")) Then AssignedDate.Text = Session.Item("ProblemAssignedDate")

        If Not IsNothing(Session.Item("ProblemProblemID")) Then ProblemID.Text = Session.Item("ProblemProblemID")

        If Not IsNothing(Session.Item("ProblemSequence")) Then Sequence.Text = Session.Item("ProblemSequence")

        If Not IsNothing(Session.Item("ProblemVendorName")) Then VendorName.Text = Session.Item("ProblemVendorName")

        If Not IsNothing(Session.Item("ProblemTicket")) Then Ticket.Text = Session.Item("ProblemTicket")

        If Not IsNothing(Session.Item("ProblemVendorContact")) Then VendorContact.Text = Session.Item("ProblemVendorContact")

        If Not IsNothing(Session.Item("ProblemVendorPhone")) Then VendorPhone.Text = Session.Item("ProblemVendorPhone")

        If Not IsNothing(Session.Item("ProblemVendorEmail")) Then VendorEmail.Text = Session.Item("ProblemVendorEmail")

        'Restore the DropDownList values.  Two thing here, first query the value of the database that
        'was saved to the session variable, store it in the database box, then go through all the 
        'business logic that populates dependent drop down lists.

        'Restore the company dropdown, bu query against the company table and populate it with all
        'available companies

        Dim bizObject As Object
        ' oStrs receives the recordset returned by each EAget call below, which replaces the
        ' instance created here.
        Dim oRecordset As New ADODB.Recordset
        Dim oStrs As New ADODB.Recordset
        ' The company list is rebuilt only when the saved company text differs exactly from the
        ' text now shown. Unlike the levels below, no trimming is applied and a blank saved value
        ' does not force a rebuild.
        If Not IsNothing(Session.Item("ProblemCompany")) Then
            If Not Session.Item("ProblemCompany") = CompanyDropDownList.SelectedItem.Text Then
                CompanyDropDownList.Items.Clear()
                ' After the rebuild the list holds the saved company first, with its name as both
                ' text and value, then a blank entry, then every company row. The saved name
                ' therefore appears twice, once at the top and once among the rows with its
                ' CompanyID as the value.
                If Not IsNothing(Session.Item("ProblemCompany")) Then CompanyDropDownList.Items.Add(New ListItem(Session.Item("ProblemCompany"), Session.Item("ProblemCompany")))
                CompanyDropDownList.Items.Add(New ListItem("", ""))
                bizObject = CreateObject("EasyAccess.biz")
                ' The condition "1=1" puts no filter on the company query.
                oStrs = bizObject.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                ' If EOF is true right after the call, there are no rows and the list keeps only
                ' the saved and blank entries.
                If Not oStrs.EOF Then
                    Do While Not oStrs.EOF
                        CompanyDropDownList.Items.Add(New ListItem(oStrs.Fields("CompanyName").Value, oStrs.Fields("CompanyID").Value))
                        oStrs.MoveNext()
                    Loop
                End If
                ' The recordset is closed and the biz object released before the next level
                ' creates its own.
                oStrs.Close()
                bizObject = Nothing
            End If
        End If

        'Restore the business unit dropdown

        If Not IsNothing(Session.Item("ProblemBusinessUnit")) Then

            ' Not binds to the comparison, not to the whole condition. The list is rebuilt when
            ' the trimmed saved text differs from the trimmed current text, or when the saved text
            ' is blank.
            If (Not Trim(Session.Item("ProblemBusinessUnit")) = Trim(BusinessUnit.SelectedItem.Text) Or Trim(Session.Item("ProblemBusinessUnit")) = "") Then
                BusinessUnit.Items.Clear()
                If Not IsNothing(Session.Item("ProblemBusinessUnit")) Then BusinessUnit.Items.Add(New ListItem(Session.Item("ProblemBusinessUnit"), Session.Item("ProblemBusinessUnit")))
                BusinessUnit.Items.Add(New ListItem("", ""))

                ' query the database for the list of Business Unit items.  This query requires a company ID so  grab
                ' the company name ID from the company dropdown to use as the foreign key

                If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                    ' SelectedItem here is the company left by the block above. Single quotes are
                    ' doubled inside the literal, so "O'Brien Ltd" becomes CompanyName = 'O''Brien
                    ' Ltd'.
                    If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                        WhereQueryLoc = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ' A blank company limits the query to business units with no company,
                        ' meaning CompanyID 0 or Null.
                        WhereQueryLoc = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If

                bizObject = CreateObject("EasyAccess.biz")
                ' Only BusinessUnitName is requested, and it is used as both the text and the
                ' value of each item.
                oStrs = bizObject.EAGet("BusinessUnit", "BusinessUnitName", WhereQueryLoc, 99999, "BusinessUnitName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not oStrs.EOF Then
                    Do While Not oStrs.EOF
                        ' Rows whose name is DBNull are skipped rather than added as items.
                        If Not IsDBNull(oStrs.Fields("BusinessUnitName").Value) Then BusinessUnit.Items.Add(New ListItem(oStrs.Fields("BusinessUnitName").Value, oStrs.Fields("BusinessUnitName").Value))
                        oStrs.MoveNext()
                    Loop
                End If

                oStrs.Close()
                bizObject = Nothing

            End If
        End If

        ' restore the site dropdown

        If Not IsNothing(Session.Item("ProblemSite")) Then
            ' The site list uses the same rebuild rule as the business unit list, comparing
            ' trimmed text and also rebuilding on a blank saved value.
            If (Not Trim(Session.Item("ProblemSite")) = Trim(SiteDropDown.SelectedItem.Text) Or Trim(Session.Item("ProblemSite")) = "") Then
                SiteDropDown.Items.Clear()
                If Not IsNothing(Session.Item("ProblemSite")) Then SiteDropDown.Items.Add(New ListItem(Session.Item("ProblemSite"), Session.Item("ProblemSite")))
                SiteDropDown.Items.Add(New ListItem("", ""))

                'Create the Where Clause

                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    ' This condition is appended to the company filter. For example, company Acme
                    ' and unit East give CompanyName = 'Acme' And BusinessUnitName = 'East' as the
                    ' site filter.
                    If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                        ' Len of a Nothing string is 0. When the business unit block did not run,
                        ' the unit condition therefore starts the clause by itself.
                        If Len(WhereQueryLoc) = 0 Then
                            WhereQueryLoc = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            WhereQueryLoc = WhereQueryLoc & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                'Query the recordset for matching sites
                bizObject = CreateObject("EasyAccess.biz")
                oStrs = bizObject.EAGet("Site", "SiteName", WhereQueryLoc, 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not oStrs.EOF Then
                    Do While Not oStrs.EOF
                        If Not IsDBNull(oStrs.Fields("SiteName").Value) And Not IsDBNull(oStrs.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(oStrs.Fields("SiteName").Value, oStrs.Fields("SiteName").Value))
                        oStrs.MoveNext()
                    Loop
                End If

                oStrs.Close()
                bizObject = Nothing

            End If
        End If

        'Restore the Organization drop down

        If Not IsNothing(Session.Item("ProblemOrganization")) Then
            ' The organization list is rebuilt under the same trimmed-mismatch-or-blank rule.
            If (Not Trim(Session.Item("ProblemOrganization")) = Trim(Organization.SelectedItem.Text) Or Trim(Session.Item("ProblemOrganization")) = "") Then
                Organization.Items.Clear()
                If Not IsNothing(Session.Item("ProblemOrganization")) Then Organization.Items.Add(New ListItem(Session.Item("ProblemOrganization"), Session.Item("ProblemOrganization")))
                Organization.Items.Add(New ListItem("", ""))

                'Create where clause

                If Not IsNothing(SiteDropDown.SelectedItem) Then
                    If Not Trim(SiteDropDown.SelectedItem.Text) = "" Then
                        If Len(WhereQueryLoc) = 0 Then
                            ' Continuing the example, site North gives CompanyName = 'Acme' And
                            ' BusinessUnitName = 'East' And SiteName = 'North'. Every condition
                            ' left by earlier levels is kept.
                            WhereQueryLoc = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        Else
                            WhereQueryLoc = WhereQueryLoc & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                'Query the recordset for matching organizations
                bizObject = CreateObject("EasyAccess.biz")
                ' If every level above was skipped or blank, WhereQueryLoc is still Nothing when
                ' it is passed here.
                oStrs = bizObject.EAGet("Organization", "OrganizationName", WhereQueryLoc, 99999, "OrganizationName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                If Not oStrs.EOF Then
                    Do While Not oStrs.EOF
                        If Not IsDBNull(oStrs.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(oStrs.Fields("OrganizationName").Value, oStrs.Fields("OrganizationName").Value))
                        oStrs.MoveNext()
                    Loop
                End If

                oStrs.Close()
                bizObject = Nothing
            End If
        End If


        '*********************************************************************
        'Restore the department dropdown

        If Not IsNothing(Session.Item("ProblemDepartment")) Then
            ' The earlier block already selected index 0 and set its text to this saved value, so
            ' the trimmed comparison matches. The department list is therefore rebuilt only when
            ' the saved text is blank.
            If (Not Trim(Session.Item("ProblemDepartment")) = Trim(Department.SelectedItem.Text) Or Trim(Session.Item("ProblemDepartment")) = "") Then
                Department.Items.Clear()
                If Not IsNothing(Session.Item("ProblemDepartment")) Then Department.Items.Add(New ListItem(Session.Item("ProblemDepartment"), Session.Item("ProblemDepartment")))
                Department.Items.Add(New ListItem("", ""))

                'Create the where clause

                If Not IsNothing(Organization.SelectedItem) Then
                    If Not Trim(Organization.SelectedItem.Text) = "" Then
                        If Len(WhereQueryLoc) = 0 Then
                            ' The organization condition is appended to the accumulated company,
                            ' business unit and site conditions.
                            WhereQueryLoc = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            WhereQueryLoc = WhereQueryLoc & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If

                'Query the recordset for matching dept
                bizObject = CreateObject("EasyAccess.biz")
                oStrs = bizObject.EAGet("Department", "DepartmentName", WhereQueryLoc, 99999, "DepartmentName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not oStrs.EOF Then
                    Do While Not oStrs.EOF
                        ' Department names that are DBNull are skipped, and each name serves as
                        ' both text and value.
                        If Not IsDBNull(oStrs.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(oStrs.Fields("DepartmentName").Value, oStrs.Fields("DepartmentName").Value))
                        oStrs.MoveNext()
                    Loop
                End If

                oStrs.Close()
                bizObject = Nothing
            End If
        End If

' Errors end here when the handler is installed. The method returns normally, and every field
' after the failing step is left unrestored.
PageError:

    End Sub

End Class
