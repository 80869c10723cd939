' Refills the business unit, site, organization and department dropdowns whenever the company
' selection changes, so the lower lists show only entries tied to the chosen company. The handler
' builds one filter string from the selected company. It then takes each list in turn: it clears
' it, inserts a blank placeholder valued 0, and appends rows fetched through the EasyAccess.biz
' object's EAGet call along with the session's login details. When the blank company is chosen,
' the filter grows at each stage, each time also requiring the previous level's ID to be 0 or
' null.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Color
Imports System.Web.Mail
Imports Microsoft.Reporting.WebForms

Partial Public Class ChangeImpactedAreas
    Inherits System.Web.UI.Page
    'Controls List

    Private Sub Company_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim Filter As String
        Dim bizObject As Object
        Dim TmpRecordset As ADODB.Recordset

      ' Unless tracing is switched on in the session, any runtime error jumps to EndFunc and the
      ' handler stops with the lists in whatever state they had reached.
      If Session("Tracing") = "False" Then
        On Error GoTo EndFunc
      End If

        ' A missing LoggedIn entry is treated as an expired session, which is discarded before
        ' sending the user to the login page flagged as a timeout.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim TmpCounter As Object
        Dim TmpCounterString As String

        TmpRecordset = New ADODB.Recordset

        TmpCounter = 0
        TmpCounterString = ""

        If Not IsNothing(Me.Company.SelectedItem) Then
            ' A blank company entry stands for records with no company, matched by an ID of 0 or
            ' null rather than by name.
            If Trim(Me.Company.SelectedItem.Text) = "" Then
                Filter = "(CompanyID = 0 or CompanyID is Null) "
            Else
                ' Single quotes are doubled so that a name such as Smith's becomes 'Smith''s'
                ' inside the filter text.
                Filter = "CompanyName = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        BusinessUnit.Items.Clear()
        ' Index 0 always holds the blank placeholder with value 0, which is why each counter
        ' starts at 0 and is incremented before every add.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        TmpCounter = 0
        bizObject = CreateObject("EasyAccess.biz")
        TmpRecordset = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", Filter, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not TmpRecordset.EOF Then
            TmpRecordset.MoveFirst()
            While Not TmpRecordset.EOF
                If Not IsDBNull(TmpRecordset.Fields("BusinessUnitName").Value) Then
                    ' The counter tracks the index of the item just added. Rows with a null name
                    ' are skipped without advancing it, so with three rows whose second name is
                    ' null, the items land at indexes 1 and 2.
                    TmpCounter = TmpCounter + 1                 'Increment counter 
                    Me.BusinessUnit.Items.Add(TmpRecordset.Fields("BusinessUnitName").Value)
                    Me.BusinessUnit.Items(TmpCounter).Text = TmpRecordset.Fields("BusinessUnitName").Value
                    Me.BusinessUnit.Items(TmpCounter).Value = TmpRecordset.Fields("BusinessUnitID").Value
                End If
                TmpRecordset.MoveNext()
            End While
        End If

        ' The recordset is closed here because the same variable receives the next stage's
        ' results.
        TmpRecordset.Close()
        bizObject = Nothing

        'Perform Sites
    If Not IsNothing(Me.Company.SelectedItem) Then
      If Trim(Me.Company.SelectedItem.Text) = "" Then
        ' Only for the blank company does the filter narrow further. A named company keeps the
        ' plain name match for every remaining list.
        Filter = Filter & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
      End If
    End If

        ImpactedAreaSite.Items.Clear()
    ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items(0).Text = " "
        ImpactedAreaSite.Items(0).Value = 0
        TmpCounter = 0
        bizObject = CreateObject("EasyAccess.biz")
    ' Sites use the business unit filter plus any clause added just above.
    TmpRecordset = bizObject.EAGet("Site", "SiteID, SiteName", Filter, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not TmpRecordset.EOF Then
            TmpRecordset.MoveFirst()
            While Not TmpRecordset.EOF
        If Not IsDBNull(TmpRecordset.Fields("SiteName").Value) Then
                    TmpCounter = TmpCounter + 1                 'Increment counter 
          ImpactedAreaSite.Items.Add(TmpRecordset.Fields("SiteName").Value)
                    ImpactedAreaSite.Items(TmpCounter).Text = TmpRecordset.Fields("SiteName").Value
                    ImpactedAreaSite.Items(TmpCounter).Value = TmpRecordset.Fields("SiteID").Value
                End If
                TmpRecordset.MoveNext()
            End While
        End If

    TmpRecordset.Close()
    bizObject = Nothing

    If ImpactedAreaSite.Items.Count < 1 Then
      ImpactedAreaSite.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
    End If

    'Perform Organization
    If Not IsNothing(Me.Company.SelectedItem) Then
      If Trim(Me.Company.SelectedItem.Text) = "" Then
        ' This clause is appended to the accumulated filter, so organizations for the blank
        ' company must lack company, business unit and site IDs.
        Filter = Filter & " and (SiteID = 0 or SiteID is Null) "
      End If
    End If

    Organization.Items.Clear()
    Organization.Items.Add(" ")
    Organization.Items(0).Text = " "
    Organization.Items(0).Value = 0
    TmpCounter = 0
    bizObject = CreateObject("EasyAccess.biz")
    TmpRecordset = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", Filter, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

    If Not TmpRecordset.EOF Then
      TmpRecordset.MoveFirst()
      While Not TmpRecordset.EOF
        If Not IsDBNull(TmpRecordset.Fields("OrganizationName").Value) Then
          TmpCounter = TmpCounter + 1                 'Increment counter 
          Organization.Items.Add(TmpRecordset.Fields("OrganizationName").Value)
          Organization.Items(TmpCounter).Text = TmpRecordset.Fields("OrganizationName").Value
          Organization.Items(TmpCounter).Value = TmpRecordset.Fields("OrganizationID").Value
        End If
        TmpRecordset.MoveNext()
      End While
    End If

    TmpRecordset.Close()
    bizObject = Nothing

    If Organization.Items.Count < 1 Then
      Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
    End If

    'Perform Department
        If Not IsNothing(Me.Company.SelectedItem) Then
            If Trim(Me.Company.SelectedItem.Text) = "" Then
        ' For the blank company, departments must now pass all four clauses: no company, business
        ' unit, site or organization ID.
        Filter = Filter & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        TmpCounter = 0
        bizObject = CreateObject("EasyAccess.biz")
        TmpRecordset = bizObject.EAGet("Department", "DepartmentID, DepartmentName", Filter, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not TmpRecordset.EOF Then
            TmpRecordset.MoveFirst()
            While Not TmpRecordset.EOF
                If Not IsDBNull(TmpRecordset.Fields("DepartmentName").Value) Then
                    TmpCounter = TmpCounter + 1                 'Increment counter 
                    Department.Items.Add(TmpRecordset.Fields("DepartmentName").Value)
                    Department.Items(TmpCounter).Text = TmpRecordset.Fields("DepartmentName").Value
                    Department.Items(TmpCounter).Value = TmpRecordset.Fields("DepartmentID").Value
                End If
                TmpRecordset.MoveNext()
            End While
        End If

        TmpRecordset.Close()
        bizObject = Nothing

' Both the error jump and normal completion end here, so a failure in one stage leaves the lists
' after it as they were before the handler ran.
EndFunc:
    End Sub

End Class
