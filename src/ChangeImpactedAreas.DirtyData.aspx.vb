' Puts a change impacted-area form back into its saved state from session values, clears those
' values, and leaves the form for the change search page. RestoreDirtyData copies the plain fields
' back, then rebuilds a chain of dropdowns: Company, BusinessUnit, Site, Organization and
' Department. Each list is refilled through a COM business object, and each child query is
' filtered by the selections made in the lists above it. A single string, strWhereClause, carries
' those filters down the chain. ClearDirtyData removes the same session keys, so a later restore
' leaves the controls as they are.
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page


    Private Sub RestoreDirtyData()
        ' When tracing is off, any runtime error jumps to GoHome and ends the sub quietly,
        ' skipping every later step. When tracing is on, errors are raised to the caller.
        If Session("Tracing") = "False" Then On Error GoTo GoHome

        If Not IsNothing(Session("ChangeImpactedAreaStatus")) Then
            ' The saved status is not matched against the existing options. Instead, the text of
            ' the first item is overwritten, and one blank item is added first if the list is
            ' empty.
            If Me.Status.Items.Count < 1 Then
                Me.Status.Items.Add(" ")
            End If
            Me.Status.SelectedIndex = 0
            Me.Status.SelectedItem.Text = Session("ChangeImpactedAreaStatus")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaSubmitter")) Then
            Me.Submitter.Text = Session("ChangeImpactedAreaSubmitter")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaCreateDate")) Then
            Me.CreateDate.Text = Session("ChangeImpactedAreaCreateDate")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaLastModifiedDate")) Then
            Me.LastModifiedDate.Text = Session("ChangeImpactedAreaLastModifiedDate")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaLastModifiedBy")) Then
            Me.LastModifiedBy.Text = Session("ChangeImpactedAreaLastModifiedBy")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaDescription")) Then
            Me.Description.Text = Session("ChangeImpactedAreaDescription")
        End If

        If Not IsNothing(Session("ChangeImpactedAreaDBID")) Then
            Me.DBID.Text = Session("ChangeImpactedAreaDBID")
        End If

        ' The same obj and rs are reused by every dropdown block below, so each block closes its
        ' recordset before the next block assigns a new one.
        Dim obj As Object
        Dim rs_dropdown As New ADODB.Recordset
        Dim rs As New ADODB.Recordset
        Dim strWhereClause As String

        ' Company is rebuilt only when the saved name differs from the current selection. A blank
        ' saved company that matches a blank selection leaves the list alone.
        If Not IsNothing(Session("ChangeImpactedAreaCompany")) AndAlso Session("ChangeImpactedAreaCompany") <> Company.SelectedItem.Text Then
            Company.Items.Clear()
            If Not IsNothing(Session("ChangeImpactedAreaCompany")) Then
                ' After Clear, the saved value becomes item 0, so it is the default selection that
                ' the BusinessUnit block filters on. A blank item and the full company list follow
                ' it. The saved name can appear again among the fetched rows.
                Company.Items.Add(New ListItem(Session("ChangeImpactedAreaCompany"), Session("ChangeImpactedAreaCompany")))
            End If
            Company.Items.Add(New ListItem("", ""))
            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    ' Company items show the name but carry CompanyID as their value. The lower
                    ' lists use the name for both text and value.
                    Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If


        ' Unlike Company, this list is also rebuilt when the saved value is blank, so a blank
        ' entry still gets a full list of options below it.
        If Not IsNothing(Session("ChangeImpactedAreaBusinessUnit")) AndAlso ((Trim(Session("ChangeImpactedAreaBusinessUnit")) <> Trim(BusinessUnit.SelectedItem.Text)) Or Trim(Session("ChangeImpactedAreaBusinessUnit")) = "") Then
            BusinessUnit.Items.Clear()
            If Not IsNothing(Session("ChangeImpactedAreaBusinessUnit")) Then
                BusinessUnit.Items.Add(New ListItem(Session("ChangeImpactedAreaBusinessUnit"), Session("ChangeImpactedAreaBusinessUnit")))
            End If

            BusinessUnit.Items.Add(New ListItem("", ""))

            ' The filter is built from the displayed text, with quotes doubled. For example, A'B
            ' gives CompanyName = 'A''B'. If there is no selected company, strWhereClause stays
            ' empty.
            If Not IsNothing(Company.SelectedItem) Then
                If Trim(Company.SelectedItem.Text) <> "" Then
                    strWhereClause = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                Else
                    ' A blank company restricts the query to rows whose CompanyID is 0 or null.
                    strWhereClause = "(CompanyID = 0 or CompanyID Is Null) "
                End If
            End If

            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("BusinessUnit", "BusinessUnitName", strWhereClause, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnitName").Value, rs.Fields("BusinessUnitName").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If

        ' Site follows the same refill rule. Its filter adds to whatever strWhereClause already
        ' holds, so it only includes the company condition when the BusinessUnit block above
        ' actually ran in this call.
        If Not IsNothing(Session("ChangeImpactedAreaSite")) AndAlso ((Trim(Session("ChangeImpactedAreaSite")) <> Trim(ImpactedAreaSite.SelectedItem.Text)) Or Trim(Session("ChangeImpactedAreaSite")) = "") Then
            ImpactedAreaSite.Items.Clear()
            If Not IsNothing(Session("ChangeImpactedAreaSite")) Then
                ImpactedAreaSite.Items.Add(New ListItem(Session("ChangeImpactedAreaSite"), Session("ChangeImpactedAreaSite")))
            End If

            ImpactedAreaSite.Items.Add(New ListItem("", ""))

            If Not IsNothing(BusinessUnit.SelectedItem) Then
                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    ' Len of an empty or unset clause is 0, so the first condition is written
                    ' without the And joiner.
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ' For example, company A'B with business unit East gives CompanyName =
                        ' 'A''B' And BusinessUnitName = 'East'.
                        strWhereClause = strWhereClause & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If

            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("Site", "SiteName", strWhereClause, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    ' Rows with a null SiteName are skipped, so no empty option appears besides
                    ' the blank that was added deliberately.
                    If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteName").Value) Then
                        ImpactedAreaSite.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteName").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If

        ' Organization repeats the pattern and is filtered by every condition gathered so far,
        ' plus the selected site.
        If Not IsNothing(Session("ChangeImpactedAreaOrganization")) AndAlso ((Trim(Session("ChangeImpactedAreaOrganization")) <> Trim(Organization.SelectedItem.Text)) Or Trim(Session("ChangeImpactedAreaOrganization")) = "") Then
            Organization.Items.Clear()
            If Not IsNothing(Session("ChangeImpactedAreaOrganization")) Then
                Organization.Items.Add(New ListItem(Session("ChangeImpactedAreaOrganization"), Session("ChangeImpactedAreaOrganization")))
            End If
            Organization.Items.Add(New ListItem("", ""))

            If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
                If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strWhereClause = strWhereClause & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If

            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("Organization", "OrganizationName", strWhereClause, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        Organization.Items.Add(New ListItem(rs.Fields("OrganizationName").Value, rs.Fields("OrganizationName").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If

        ' Department is the last list in the chain. Its query can carry up to four accumulated
        ' conditions, from company down to organization.
        If Not IsNothing(Session("ChangeImpactedAreaDepartment")) AndAlso ((Trim(Session("ChangeImpactedAreaDepartment")) <> Trim(Department.SelectedItem.Text)) Or Trim(Session("ChangeImpactedAreaDepartment")) = "") Then
            Department.Items.Clear()
            If Not IsNothing(Session("ChangeImpactedAreaDepartment")) Then
                Department.Items.Add(New ListItem(Session("ChangeImpactedAreaDepartment"), Session("ChangeImpactedAreaDepartment")))
            End If
            Department.Items.Add(New ListItem("", ""))

            If Not IsNothing(Organization.SelectedItem) Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(strWhereClause) = 0 Then
                        strWhereClause = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strWhereClause = strWhereClause & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If

            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("Department", "DepartmentName", strWhereClause, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        Department.Items.Add(New ListItem(rs.Fields("DepartmentName").Value, rs.Fields("DepartmentName").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If

' This is the target of the error handler, and it is also reached normally at the end of the sub.
GoHome:
    End Sub

    ''' <summary>
    ''' Removes every key that RestoreDirtyData reads, so a later restore finds nothing and leaves
    ''' the controls unchanged.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo GoHome

        Session.Remove("ChangeImpactedAreaStatus")
        Session.Remove("ChangeImpactedAreaDescription")
        Session.Remove("ChangeImpactedAreaCompany")
        Session.Remove("ChangeImpactedAreaBusinessUnit")
        Session.Remove("ChangeImpactedAreaSite")
        Session.Remove("ChangeImpactedAreaOrganization")
        Session.Remove("ChangeImpactedAreaDepartment")
        Session.Remove("ChangeImpactedAreaDBID")
        Session.Remove("ChangeImpactedAreaSubmitter")
        Session.Remove("ChangeImpactedAreaCreateDate")
        Session.Remove("ChangeImpactedAreaLastModifiedBy")
        Session.Remove("ChangeImpactedAreaLastModifiedDate")

        ' The record-lock id is removed as well, so nothing for this record survives the clear.
        Session.Remove("RecordLockChangeImpactedAreaID")

GoHome:
    End Sub

    'Search records
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo GoHome

        ' Form values are saved before leaving, so they can be restored when the user returns to
        ' this page.
        SaveDirtyData()

        Session.Remove("JustLoggedIn")

        ' Sets JustLoggedIn to True before the redirect to the search page.
        Session.Add("JustLoggedIn", "True")
        ' Redirect ends the current response, so the code after this line is not run on the normal
        ' path.
        Response.Redirect("ChangeSearch.aspx")

GoHome:

    End Sub
    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo GoHome

        ' This check compares the session login type with Contact.
        If Session("LoginType") = "Contact" Then
        End If


GoHome:
    End Function

End Class
