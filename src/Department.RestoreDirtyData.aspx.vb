Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports ADODB

Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class Department
  Inherits System.Web.UI.Page

  Public Sub RestoreDirtyData()
    ' Purpose: 	This subroutine restores the dirty form data variables from the session variables.
    '          	It is used after AutoPostBack fields are set and the user did not cancel the record.
    '		  			In one case the user selects a calendar date and will be returning with a PostBack.
    '           Note: The fields have to be explicitly restored in the page Sub Form_Load().
    '           Note: The session fields have to be explicitly stored in the page Sub Form_Load().

    Const cstrBadField As String = "**"

    ' Only when Tracing is exactly "False" do errors jump to the handler and get swallowed. With
    ' any other value, or no value, errors reach the caller.
    If Session("Tracing") = "False" Then
      On Error GoTo RestoreDirtyDataError
    End If

    'Dirty Department database............................

    If Not IsNothing(Session("DepartmentDBID")) Then
      ' Each field is restored only when its session key exists. A missing key leaves the posted
      ' value in place.
      DBID.Text = Session("DepartmentDBID")
    End If

    If Not IsNothing(Session("DepartmentName")) Then
      Name.Text = Session("DepartmentName")
    End If

    If Not IsNothing(Session("DepartmentAddress")) Then
      Address.Text = Session("DepartmentAddress")
    End If

    If Not IsNothing(Session("DepartmentCity")) Then
      City.Text = Session("DepartmentCity")
    End If

    If Not IsNothing(Session("DepartmentState")) Then
      ' The entry with the saved text is selected, so its value matches what is shown.
      State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("DepartmentState")))
    End If

    If Not IsNothing(Session("DepartmentCountry")) Then
      Country.Text = Session("DepartmentCountry")
    End If

    If Not IsNothing(Session("DepartmentZip")) Then
      Zip.Text = Session("DepartmentZip")
    End If

    If Not IsNothing(Session("DepartmentPhone")) Then
      Phone.Text = Session("DepartmentPhone")
    End If

    If Not IsNothing(Session("DepartmentFax")) Then
      Fax.Text = Session("DepartmentFax")
    End If

    If Not IsNothing(Session("DepartmentWebsite")) Then
      Website.Text = Session("DepartmentWebsite")
    End If

    If Not IsNothing(Session("DepartmentVendor")) Then
      Vendor.Text = Session("DepartmentVendor")
    End If

    If Not IsNothing(Session("DepartmentStatus")) Then
      Status.SelectedIndex = 0
      Status.SelectedItem.Text = Session("DepartmentStatus")
    End If

    If Not IsNothing(Session("DepartmentCategory")) Then
      ' Same pattern as State. The first item is selected and then renamed to the saved category.
      Category.SelectedIndex = 0
      Category.SelectedItem.Text = Session("DepartmentCategory")
    End If

    If Not IsNothing(Session("DepartmentConnectivity")) Then
      Connectivity.SelectedIndex = 0
      Connectivity.SelectedItem.Text = Session("DepartmentConnectivity")
    End If

    If Not IsNothing(Session("DepartmentSLA")) Then
      SLA.SelectedIndex = 0
      SLA.SelectedItem.Text = Session("DepartmentSLA")
    End If

    If Not IsNothing(Session("DepartmentComment")) Then
      Comment.Text = Session("DepartmentComment")
    End If

    If Not IsNothing(Session("DepartmentAttributeValue")) Then
      AttributeValue.Text = Session("DepartmentAttributeValue")
    End If

    If Not IsNothing(Session("DepartmentAttributesList")) Then
      ' This renames whichever item is currently selected to the saved text. It does not search
      ' the list for a matching item.
      AttributesList.SelectedItem.Text = Session("DepartmentAttributesList")
    End If

    If Not IsNothing(Session("DepartmentAttribute")) Then
      Attribute.Text = Session("DepartmentAttribute")
    End If

    If Not IsNothing(Session("DepartmentValuesList")) Then
      ValuesList.SelectedItem.Text = Session("DepartmentValuesList")
    End If

    If Not IsNothing(Session("DepartmentJournalEntry")) Then
      JournalEntry.Text = Session("DepartmentJournalEntry")
    End If

    If Not IsNothing(Session("DepartmentStartDate")) Then
      StartDate.Text = Session("DepartmentStartDate")
    End If

    If Not IsNothing(Session("DepartmentEndDate")) Then
      EndDate.Text = Session("DepartmentEndDate")
    End If

    If Not IsNothing(Session("DepartmentExpiryDate")) Then
      ExpiryDate.Text = Session("DepartmentExpiryDate")
    End If

    If Not IsNothing(Session("DepartmentRenewalDate")) Then
      RenewalDate.Text = Session("DepartmentRenewalDate")
    End If

    ' One recordset variable is reused for every query below. Each query's recordset is closed
    ' before the next query runs.
    Dim oRs As New ADODB.Recordset
    Dim oRs2 As New ADODB.Recordset
    Dim sOutput As Object

    'Handle dependent drop downs........................................

    If Not IsNothing(Session("DepartmentCompanyDropDownName")) Then

      'only change function if drop down value has changed
      If Trim(Session("DepartmentCompanyDropDownName")) <> Trim(CompanyDropDown.SelectedItem.Text) Or Trim(Session("DepartmentCompanyDropDownName")) = "" Then

        'remove dependent drop downs
        CompanyDropDown.Items.Clear()

        'populate parent drop down
        If Not IsNothing(Session("DepartmentCompanyDropDownID")) Then
          ' The saved choice is added first, so it becomes the list's first item, ahead of the
          ' blank item and the loaded rows.
          CompanyDropDown.Items.Add(New ListItem(Session("DepartmentCompanyDropDownName"), Session("DepartmentCompanyDropDownID")))
        End If

        ' The blank item with value 0 stands for "none". Later checks compare selected values with
        ' 0, so this item must keep the value 0.
        CompanyDropDown.Items.Add(New ListItem("", 0))

        'populate child drop downs
        sOutput = CreateObject("EasyAccess.biz")
        ' The filter "1=1" matches every company, so this list does not depend on any other
        ' choice.
        oRs = sOutput.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not oRs.EOF Then
          While Not oRs.EOF
            ' Each item's value is the database ID. This value is what the dependent lists put
            ' into their filters.
            CompanyDropDown.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyID").Value))
            oRs.MoveNext()
          End While
        End If

        oRs.Close()
        ' Drops the data access object. A new one is created for each later query.
        sOutput = Nothing

      End If

    End If

    '...............................................

    If Not IsNothing(Session("DepartmentBusinessUnitDropDownName")) Then

      'only change function if drop down value has changed
      If Trim(Session("DepartmentBusinessUnitDropDownName")) <> Trim(BusinessUnitDropDown.SelectedItem.Text) Or Trim(Session("DepartmentBusinessUnitDropDownName")) = "" Then

        'remove dependent drop downs
        BusinessUnitDropDown.Items.Clear()

        'populate parent drop down
        If Not IsNothing(Session("DepartmentBusinessUnitDropDownID")) Then
          BusinessUnitDropDown.Items.Add(New ListItem(Session("DepartmentBusinessUnitDropDownName"), Session("DepartmentBusinessUnitDropDownID")))
        End If

        BusinessUnitDropDown.Items.Add(New ListItem("", 0))

        'populate child drop downs

        'New code..................
        'Handle case when company selected 

        'only retrieve organizations for valid companies 
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
          ' The selected value is pasted into the filter text, so only numeric values are used. A
          ' company value of "12" gives the filter "CompanyID = 12".
          If IsNumeric(CompanyDropDown.SelectedItem.Value) AndAlso CompanyDropDown.SelectedItem.Value <> 0 Then

            sOutput = CreateObject("EasyAccess.biz")
            oRs = sOutput.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then

              While Not oRs.EOF

                'Only add the organization list item if an organization exists
                If Not IsDBNull(oRs.Fields("BusinessUnitName").Value) And Not IsDBNull(oRs.Fields("BusinessUnitID").Value) Then

                  ' Rows with a null name or null ID are skipped, because each list item needs
                  ' both text and a value.
                  BusinessUnitDropDown.Items.Add(New ListItem(oRs.Fields("BusinessUnitName").Value, oRs.Fields("BusinessUnitID").Value))

                End If

                oRs.MoveNext()

              End While

            End If

            ' Closed in every branch where it was opened, before oRs is reassigned.
            oRs.Close()
            sOutput = Nothing

          End If
        End If

        'New code..................
        'Handle case when no company is selected 

        'only retrieve organizations for valid companies 
        If CompanyDropDown.SelectedItem.Value = 0 Then

          If Trim(CompanyDropDown.SelectedItem.Text) = "" Then

            sOutput = CreateObject("EasyAccess.biz")
            ' This runs only when the selected company has the value 0 and blank text. It
            ' appends the units that have no company, CompanyID 0 or null.
            oRs = sOutput.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then

              While Not oRs.EOF

                'Only add the organization list item if an organization exists
                If Not IsDBNull(oRs.Fields("BusinessUnitName").Value) And Not IsDBNull(oRs.Fields("BusinessUnitID").Value) Then

                  BusinessUnitDropDown.Items.Add(New ListItem(oRs.Fields("BusinessUnitName").Value, oRs.Fields("BusinessUnitID").Value))

                End If

                oRs.MoveNext()

              End While

            End If

            oRs.Close()
            sOutput = Nothing

          End If
        End If

      End If

    End If

    '...............................................

    If Not IsNothing(Session("DepartmentSiteDropDownName")) Then

      'only change function if drop down value has changed
      If Trim(Session("DepartmentSiteDropDownName")) <> Trim(SiteDropDown.SelectedItem.Text) Or Trim(Session("DepartmentSiteDropDownName")) = "" Then

        'remove dependent drop downs
        SiteDropDown.Items.Clear()

        'populate parent drop down
        If Not IsNothing(Session("DepartmentSiteDropDownID")) Then
          SiteDropDown.Items.Add(New ListItem(Session("DepartmentSiteDropDownName"), Session("DepartmentSiteDropDownID")))
        End If

        SiteDropDown.Items.Add(New ListItem("", 0))

        'populate child drop downs

        'only retrieve sites for valid business units and the null business unit
        If Not IsNothing(BusinessUnitDropDown.SelectedItem) Then
          If IsNumeric(BusinessUnitDropDown.SelectedItem.Value) Then

            sOutput = CreateObject("EasyAccess.biz")
            ' Sites follow only the business unit. Choosing the blank unit (value 0) queries
            ' "BusinessUnitID = 0", and the block below then rebuilds the list.
            oRs = sOutput.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & Trim(BusinessUnitDropDown.SelectedItem.Value), 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then

              While Not oRs.EOF

                'Only add the site list item if an site exists
                If Not IsDBNull(oRs.Fields("SiteName").Value) And Not IsDBNull(oRs.Fields("SiteID").Value) Then

                  SiteDropDown.Items.Add(New ListItem(oRs.Fields("SiteName").Value, oRs.Fields("SiteID").Value))

                End If

                oRs.MoveNext()

              End While

            End If

            oRs.Close()
            sOutput = Nothing

          End If
        End If

        'Handle case when a valid company and the null business unit are selected (sites are dependent exclusively on business units)

        If Not IsNothing(CompanyDropDown.SelectedItem) Then

          If IsNumeric(CompanyDropDown.SelectedItem.Value) Then

            If Not IsNothing(BusinessUnitDropDown.SelectedItem) Then

              If IsNumeric(BusinessUnitDropDown.SelectedItem.Value) Then

                'populate drop down for null business unit
                If BusinessUnitDropDown.SelectedItem.Value = 0 Then

                  'redo drop down
                  SiteDropDown.Items.Clear()

                  'populate parent drop down
                  If Not IsNothing(Session("DepartmentSiteDropDownID")) Then
                    ' This rebuild replaces the list made just above. It happens when a numeric
                    ' company is chosen together with the blank unit.
                    SiteDropDown.Items.Add(New ListItem(Session("DepartmentSiteDropDownName"), Session("DepartmentSiteDropDownID")))
                  End If

                  SiteDropDown.Items.Add(New ListItem("", 0))

                  sOutput = CreateObject("EasyAccess.biz")
                  ' The filter combines company and "no unit". Company 5 gives "(CompanyID = 5)
                  ' and (BusinessUnitID = 0 or BusinessUnitID Is Null)".
                  oRs = sOutput.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CompanyDropDown.SelectedItem.Value & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                  If Not oRs.EOF Then

                    While Not oRs.EOF

                      'Only add the site list item if an site exists
                      If Not IsDBNull(oRs.Fields("SiteName").Value) And Not IsDBNull(oRs.Fields("SiteID").Value) Then

                        SiteDropDown.Items.Add(New ListItem(oRs.Fields("SiteName").Value, oRs.Fields("SiteID").Value))

                      End If

                      oRs.MoveNext()

                    End While

                  End If

                  oRs.Close()
                  sOutput = Nothing

                End If

              End If
            End If
          End If
        End If

        'Handle case when neither company nor business unit selected 

        If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropDown.SelectedItem.Text) = "" Then

          sOutput = CreateObject("EasyAccess.biz")
          ' This runs when both company and unit texts are blank. It appends sites tied to
          ' neither, after any items already added.
          oRs = sOutput.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

          If Not oRs.EOF Then

            While Not oRs.EOF

              'Only add the site list item if an site exists
              If Not IsDBNull(oRs.Fields("SiteName").Value) And Not IsDBNull(oRs.Fields("SiteID").Value) Then

                SiteDropDown.Items.Add(New ListItem(oRs.Fields("SiteName").Value, oRs.Fields("SiteID").Value))

              End If

              oRs.MoveNext()

            End While

          End If

          oRs.Close()
          sOutput = Nothing

        End If

      End If

    End If

    '...............................................

    If Not IsNothing(Session("DepartmentOrganizationDropDownName")) Then

      'only change function if drop down value has changed
      If Trim(Session("DepartmentOrganizationDropDownName")) <> Trim(OrganizationDropDown.SelectedItem.Text) Or Trim(Session("DepartmentOrganizationDropDownName")) = "" Then

        'remove dependent drop downs
        OrganizationDropDown.Items.Clear()

        'populate parent drop down
        If Not IsNothing(Session("DepartmentOrganizationDropDownID")) Then
          OrganizationDropDown.Items.Add(New ListItem(Session("DepartmentOrganizationDropDownName"), Session("DepartmentOrganizationDropDownID")))
        End If

        OrganizationDropDown.Items.Add(New ListItem("", 0))

        'populate child drop downs

        'only retrieve organizations for valid sites

        If Not IsNothing(SiteDropDown.SelectedItem) Then
          If IsNumeric(SiteDropDown.SelectedItem.Value) Then

            sOutput = CreateObject("EasyAccess.biz")
            ' Organizations are filtered by site only. The chosen company and unit do not narrow
            ' this query.
            oRs = sOutput.EAGet("Organization", "OrganizationID, OrganizationName", "SiteID = " & Trim(SiteDropDown.SelectedItem.Value), 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then

              While Not oRs.EOF

                'Only add the organization list item if an organization exists
                If Not IsDBNull(oRs.Fields("OrganizationName").Value) And Not IsDBNull(oRs.Fields("OrganizationID").Value) Then

                  OrganizationDropDown.Items.Add(New ListItem(oRs.Fields("OrganizationName").Value, oRs.Fields("OrganizationID").Value))

                End If

                oRs.MoveNext()

              End While

            End If

            oRs.Close()
            sOutput = Nothing

          End If
        End If

        'New code..................

        'Dependent organization dropdowns on site drop down

        'Handle case when no company, business unit or site is selected 

        If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropDown.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then

          sOutput = CreateObject("EasyAccess.biz")
          ' This runs when company, unit and site texts are all blank. The next check resets
          ' the list to just the blank item only when the site value is 0 and either the unit value
          ' or the company value is nonzero.
          oRs = sOutput.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

          If Not oRs.EOF Then

            While Not oRs.EOF

              'Only add the organization list item if an organization exists
              If Not IsDBNull(oRs.Fields("OrganizationName").Value) And Not IsDBNull(oRs.Fields("OrganizationID").Value) Then

                OrganizationDropDown.Items.Add(New ListItem(oRs.Fields("OrganizationName").Value, oRs.Fields("OrganizationID").Value))

              End If

              oRs.MoveNext()

            End While

          End If

          oRs.Close()
          sOutput = Nothing

        End If

        'Handle case when company or business unit is selected but site is not selected

        If (((BusinessUnitDropDown.SelectedItem.Value <> 0) Or (CompanyDropDown.SelectedItem.Value <> 0)) And (SiteDropDown.SelectedItem.Value = 0)) Then

          'clear drop down
          OrganizationDropDown.Items.Clear()

          'populate with null row
          OrganizationDropDown.Items.Add(New ListItem("", 0))

        End If

        '...............................................

      End If

    End If

    ' Keeps the normal path from falling into the error label below.
    Exit Sub

' The handler does nothing, so an error ends the restore silently. Fields and lists already set
' keep their values, and the later steps are skipped.
RestoreDirtyDataError:

    'Note: What works for me is first running the form when an error occurs
    'then I add the error checking function here. Then I rerun and set some 
    'address field to a bad value of ** to instigate the error. This error checking
    'code will properly show a passed value of ** when the value does not exist
    'in the database.

  End Sub


End Class
