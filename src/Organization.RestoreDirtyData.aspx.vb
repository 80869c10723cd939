' Copies values held in session state under keys starting with "Organization" back into the page's
' form controls. Text boxes take the saved text directly, while several list controls have the
' text, and sometimes the value, of their selected or first entry overwritten instead of having a
' matching entry chosen. The Company, BusinessUnit and Site lists are then rebuilt in that order,
' each filtered by the selection left in the one before it, with rows fetched through a late-bound
' EasyAccess.biz component. When session tracing is "False", any error jumps to a cleanup label
' that closes an open recordset and ends the method, so later fields stay unrestored.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.DirectoryServices
Imports System.Web.Mail
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Web.UI.WebControls
Imports ADODB

Partial Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each session key is applied only when present, so controls with no saved value keep their
    ''' current content. A stored empty string still counts as present and blanks the control. The
    ''' order matters at the end: the business unit rebuild reads the company selection, and the
    ''' site rebuild reads both.
    ''' </summary>
    Sub RestoreDirtyData()
        ' The handler is installed only when the session value equals "False". For any other
        ' value, including a missing one, there is no handler, so the first error goes straight to
        ' the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Not IsNothing(Session("OrganizationAttributeValue")) Then
            AttributeValue.Text = Session("OrganizationAttributeValue")
        End If

        If Not IsNothing(Session("OrganizationAttributesList")) Then
            ' This rewrites the display text of whichever entry is currently selected; that
            ' entry's value is unchanged. If the list reports no selected item, the assignment
            ' raises an error.
            AttributesList.SelectedItem.Text = Session("OrganizationAttributesList")
        End If

        If Not IsNothing(Session("OrganizationAttribute")) Then
            Attribute.Text = Session("OrganizationAttribute")
        End If

        If Not IsNothing(Session("OrganizationValuesList")) Then
            ValuesList.SelectedItem.Text = Session("OrganizationValuesList")
        End If

        If Not IsNothing(Session("OrganizationJournalEntry")) Then
            JournalEntry.Text = Session("OrganizationJournalEntry")
        End If

        If Not IsNothing(Session("OrganizationDBID")) Then
            DBID.Text = Session("OrganizationDBID")
        End If

        If Not IsNothing(Session("OrganizationName")) Then
            Name.Text = Session("OrganizationName")
        End If

        ' Both the name and the ID must be saved. The first entry is then selected and its text
        ' and value are replaced with the saved pair, while the other entries stay as they were.
        If Not IsNothing(Session("OrganizationDepartmentDropDownName")) And Not IsNothing(Session("OrganizationDepartmentDropDownID")) Then
            DepartmentDropDown.SelectedIndex = 0
            DepartmentDropDown.SelectedItem.Text = Session("OrganizationDepartmentDropDownName")
            DepartmentDropDown.SelectedItem.Value = Session("OrganizationDepartmentDropDownID")
        End If

        If Not IsNothing(Session("OrganizationContactDropDownName")) And Not IsNothing(Session("OrganizationContactDropDownID")) Then
            ContactDropDown.SelectedIndex = 0
            ContactDropDown.SelectedItem.Text = Session("OrganizationContactDropDownName")
            ContactDropDown.SelectedItem.Value = Session("OrganizationContactDropDownID")
        End If

        If Not IsNothing(Session("OrganizationAddress")) Then
            Address.Text = Session("OrganizationAddress")
        End If

        If Not IsNothing(Session("OrganizationCity")) Then
            City.Text = Session("OrganizationCity")
        End If

        ' If no entry has the saved text, FindByText gives Nothing and the index lookup yields -1.
        If Not IsNothing(Session("OrganizationState")) Then
            ' The entry with the saved text is selected, so its value matches what is shown.
            State.SelectedIndex = State.Items.IndexOf(State.Items.FindByText(Session("OrganizationState")))
        End If

        If Not IsNothing(Session("OrganizationCountry")) Then
            Country.Text = Session("OrganizationCountry")
        End If

        If Not IsNothing(Session("OrganizationZip")) Then
            Zip.Text = Session("OrganizationZip")
        End If

        If Not IsNothing(Session("OrganizationPhone")) Then
            Phone.Text = Session("OrganizationPhone")
        End If

        If Not IsNothing(Session("OrganizationFax")) Then
            Fax.Text = Session("OrganizationFax")
        End If

        If Not IsNothing(Session("OrganizationWebsite")) Then
            Website.Text = Session("OrganizationWebsite")
        End If

        If Not IsNothing(Session("OrganizationVendor")) Then
            Vendor.Text = Session("OrganizationVendor")
        End If

        If Not IsNothing(Session("OrganizationStatus")) Then
            ' Only the text of the first entry is replaced here; its value stays as it was. For
            ' example, if the first Status entry was "Active" with value "1" and "Closed" was
            ' saved, the list shows "Closed" but still posts "1". The same holds for Category,
            ' Connectivity and SLA below.
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("OrganizationStatus")
        End If

        If Not IsNothing(Session("OrganizationCategory")) Then
            Category.SelectedIndex = 0
            Category.SelectedItem.Text = Session("OrganizationCategory")
        End If

        If Not IsNothing(Session("OrganizationConnectivity")) Then
            Connectivity.SelectedIndex = 0
            Connectivity.SelectedItem.Text = Session("OrganizationConnectivity")
        End If

        If Not IsNothing(Session("OrganizationSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("OrganizationSLA")
        End If

        If Not IsNothing(Session("OrganizationComment")) Then
            Comment.Text = Session("OrganizationComment")
        End If

        If Not IsNothing(Session("OrganizationStartDate")) Then
            StartDate.Text = Session("OrganizationStartDate")
        End If

        If Not IsNothing(Session("OrganizationEndDate")) Then
            EndDate.Text = Session("OrganizationEndDate")
        End If

        If Not IsNothing(Session("OrganizationExpiryDate")) Then
            ExpiryDate.Text = Session("OrganizationExpiryDate")
        End If

        If Not IsNothing(Session("OrganizationRenewalDate")) Then
            RenewalDate.Text = Session("OrganizationRenewalDate")
        End If

        ' rsRecords is declared ahead of all queries so the cleanup label can test and close it
        ' wherever an error happens.
        Dim rsRecords, rsDetailsRecords As New ADODB.Recordset
        Dim rs As Object

        ' The company list is rebuilt only when a name was saved and it either differs from the
        ' currently selected text or is blank. This comparison is untrimmed, unlike the business
        ' unit and site checks below. If the list has no selected item, reading its text raises an
        ' error.
        If Not IsNothing(Session("OrganizationCompanyDropDownName")) AndAlso _
            ((Session("OrganizationCompanyDropDownName") <> CompanyDropDown.SelectedItem.Text) Or _
             (Trim(Session("OrganizationCompanyDropDownName")) = "")) Then

            ' After clearing, the list is ordered as follows: the saved pair first (only if an ID
            ' was also saved), then a blank entry with value 0, then every company row.
            CompanyDropDown.Items.Clear()

            If Not IsNothing(Session("OrganizationCompanyDropDownID")) Then
                CompanyDropDown.Items.Add(New ListItem(Session("OrganizationCompanyDropDownName"), Session("OrganizationCompanyDropDownID")))
            End If

            CompanyDropDown.Items.Add(New ListItem("", 0))

            rs = CreateObject("EasyAccess.biz")

            ' Arguments are an entity name, a column list, a filter expression ("1=1" matches
            ' every row), 99999, an ordering column, and the caller's login type, login ID and
            ' session ID.
            rsRecords = rs.EAget("Company", _
                                 "CompanyID, CompanyName", _
                                 "1=1", _
                                 99999, _
                                 "CompanyName", _
                                 Session("LoginType"), _
                                 Session("LoginID"), _
                                 Session.SessionID)

            If Not rsRecords.EOF Then
                Do While Not rsRecords.EOF
                    CompanyDropDown.Items.Add(New ListItem(rsRecords.Fields("CompanyName").Value,
                                                           rsRecords.Fields("CompanyID").Value))
                    rsRecords.MoveNext()
                Loop
            End If

            ' The recordset is closed before the reference is reused for the next query, so the
            ' cleanup check only has to deal with the most recent one.
            rsRecords.Close()
            rs = Nothing
        End If

        ' Both sides are trimmed here, so " Sales" and "Sales" count as the same and do not
        ' trigger a rebuild.
        If Not IsNothing(Session("OrganizationBusinessUnitDropDownName")) AndAlso _
            ((Trim(Session("OrganizationBusinessUnitDropDownName")) <> Trim(BusinessUnitDropDown.SelectedItem.Text)) Or _
             (Trim(Session("OrganizationBusinessUnitDropDownName")) = "")) Then

            BusinessUnitDropDown.Items.Clear()

            If Not IsNothing(Session("OrganizationBusinessUnitDropDownID")) Then
                BusinessUnitDropDown.Items.Add(New ListItem(Session("OrganizationBusinessUnitDropDownName"), Session("OrganizationBusinessUnitDropDownID")))
            End If

            BusinessUnitDropDown.Items.Add(New ListItem("", 0))

            ' A query runs only when the selected company value is numeric, because it is joined
            ' directly into the filter. For example, value "12" gives "CompanyID = 12".
            If Not IsNothing(CompanyDropDown.SelectedItem) Then
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                    rs = CreateObject("EasyAccess.biz")

                    rsRecords = rs.EAGet("BusinessUnit", _
                                         "BusinessUnitID, BusinessUnitName", _
                                         "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), _
                                         99999, _
                                         "BusinessUnitName", _
                                         Session("LoginType"), _
                                         Session("LoginID"), _
                                         Session.SessionID)

                    If Not rsRecords.EOF Then
                        Do While Not rsRecords.EOF
                            ' Rows with a null name or ID are skipped. Both fields are read for
                            ' every row because And does not short-circuit.
                            If Not IsDBNull(rsRecords.Fields("BusinessUnitName").Value) And _
                               Not IsDBNull(rsRecords.Fields("BusinessUnitID").Value) Then
                                BusinessUnitDropDown.Items.Add(New ListItem(rsRecords.Fields("BusinessUnitName").Value,
                                                                            rsRecords.Fields("BusinessUnitID").Value))
                            End If
                            rsRecords.MoveNext()
                        Loop
                    End If

                    rsRecords.Close()
                    rs = Nothing
                End If
            End If

            ' This handles a selected company that has a nonzero value but blank text. Business
            ' units with no company are appended after any units loaded for that ID. The string
            ' value is compared with the number 0, so a non-numeric value raises an error here.
            If CompanyDropDown.SelectedItem.Value <> 0 AndAlso Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                rs = CreateObject("EasyAccess.biz")

                rsRecords = rs.EAGet("BusinessUnit", _
                                     "BusinessUnitID, BusinessUnitName", _
                                     "CompanyID = 0 or CompanyID Is Null", _
                                     99999, _
                                     "BusinessUnitName", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)

                If Not rsRecords.EOF Then
                    Do While Not rsRecords.EOF
                        If Not IsDBNull(rsRecords.Fields("BusinessUnitName").Value) And _
                           Not IsDBNull(rsRecords.Fields("BusinessUnitID").Value) Then
                            BusinessUnitDropDown.Items.Add(New ListItem(rsRecords.Fields("BusinessUnitName").Value,
                                                                        rsRecords.Fields("BusinessUnitID").Value))
                        End If
                        rsRecords.MoveNext()
                    Loop
                End If

                rsRecords.Close()
                rs = Nothing
            End If

        End If

        ' Same rule as for business units: the list is rebuilt when the trimmed saved site name
        ' differs from the current selection or is blank.
        If Not IsNothing(Session("OrganizationSiteDropDownName")) AndAlso _
           ((Trim(Session("OrganizationSiteDropDownName")) <> Trim(SiteDropDown.SelectedItem.Text)) Or _
           (Trim(Session("OrganizationSiteDropDownName")) = "")) Then

            SiteDropDown.Items.Clear()

            If Not IsNothing(Session("OrganizationSiteDropDownID")) Then
                SiteDropDown.Items.Add(New ListItem(Session("OrganizationSiteDropDownName"), Session("OrganizationSiteDropDownID")))
            End If

            SiteDropDown.Items.Add(New ListItem("", 0))

            ' This loads the sites of the selected business unit, using its numeric value in the
            ' filter as above.
            If Not IsNothing(BusinessUnitDropDown.SelectedItem) Then
                If IsNumeric(BusinessUnitDropDown.SelectedItem.Value) Then
                    rs = CreateObject("EasyAccess.biz")

                    rsRecords = rs.EAGet("Site", _
                                         "SiteID, SiteName", _
                                         "BusinessUnitID = " & Trim(BusinessUnitDropDown.SelectedItem.Value), _
                                         99999, _
                                         "SiteName", _
                                         Session("LoginType"), _
                                         Session("LoginID"), _
                                         Session.SessionID)

                    If Not rsRecords.EOF Then
                        Do While Not rsRecords.EOF
                            If Not IsDBNull(rsRecords.Fields("SiteName").Value) And _
                               Not IsDBNull(rsRecords.Fields("SiteID").Value) Then
                                SiteDropDown.Items.Add(New ListItem(rsRecords.Fields("SiteName").Value,
                                                                    rsRecords.Fields("SiteID").Value))
                            End If
                            rsRecords.MoveNext()
                        Loop
                    End If

                    rsRecords.Close()
                    rs = Nothing
                End If
            End If

            ' When the blank business unit (value 0) is selected, the list is cleared and rebuilt,
            ' replacing the rows just loaded for "BusinessUnitID = 0". It is refilled with the
            ' sites of the selected company that have no business unit. For company 12 the filter
            ' becomes "(CompanyID = 12) and (BusinessUnitID = 0 or BusinessUnitID Is Null)".
            If Not IsNothing(CompanyDropDown.SelectedItem) AndAlso IsNumeric(CompanyDropDown.SelectedItem.Value) AndAlso _
               Not IsNothing(BusinessUnitDropDown.SelectedItem) AndAlso IsNumeric(BusinessUnitDropDown.SelectedItem.Value) Then
                If BusinessUnitDropDown.SelectedItem.Value = 0 Then
                    SiteDropDown.Items.Clear()

                    If Not IsNothing(Session("OrganizationSiteDropDownID")) Then
                        SiteDropDown.Items.Add(New ListItem(Session("OrganizationSiteDropDownName"), Session("OrganizationSiteDropDownID")))
                    End If

                    SiteDropDown.Items.Add(New ListItem("", 0))

                    rs = CreateObject("EasyAccess.biz")

                    rsRecords = rs.EAGet("Site", _
                                         "SiteID, SiteName", _
                                         "(CompanyID = " & CompanyDropDown.SelectedItem.Value & _
                                         ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", _
                                         99999, _
                                         "SiteName", _
                                         Session("LoginType"), _
                                         Session("LoginID"), _
                                         Session.SessionID)


                    If Not rsRecords.EOF Then
                        Do While Not rsRecords.EOF
                            If Not IsDBNull(rsRecords.Fields("SiteName").Value) And _
                               Not IsDBNull(rsRecords.Fields("SiteID").Value) Then
                                SiteDropDown.Items.Add(New ListItem(rsRecords.Fields("SiteName").Value,
                                                                    rsRecords.Fields("SiteID").Value))
                            End If
                            rsRecords.MoveNext()
                        Loop
                    End If

                    rsRecords.Close()
                    rs = Nothing
                End If
            End If

            ' When both the company and the business unit texts are blank, sites attached to
            ' neither are appended to whatever the list holds by now. And evaluates both sides, so
            ' a list with no selected item raises an error here.
            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropDown.SelectedItem.Text) = "" Then
                rs = CreateObject("EasyAccess.biz")

                rsRecords = rs.EAGet("Site", _
                                     "SiteID, SiteName", _
                                     "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", _
                                     99999, _
                                     "SiteName", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)

                If Not rsRecords.EOF Then
                    Do While Not rsRecords.EOF
                        If Not IsDBNull(rsRecords.Fields("SiteName").Value) And _
                           Not IsDBNull(rsRecords.Fields("SiteID").Value) Then
                            SiteDropDown.Items.Add(New ListItem(rsRecords.Fields("SiteName").Value,
                                                                rsRecords.Fields("SiteID").Value))
                        End If
                        rsRecords.MoveNext()
                    Loop
                End If

                rsRecords.Close()
                rs = Nothing
            End If
        End If

' This label is reached on normal completion and from the error handler. Resume Next keeps the
' cleanup itself from raising an error.
Exit_Handler:
        On Error Resume Next
        ' A recordset stays open only if an error interrupted a loop. After a normal run it is
        ' already closed, so this close is skipped.
        If Not rsRecords Is Nothing AndAlso rsRecords.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsRecords.Close()
        End If
        ' Leaving here keeps normal flow from falling into the error handler below.
        Exit Sub

Err_Handler:
        ' Resume clears the pending error and jumps to cleanup. The rest of the restoration is
        ' abandoned without any report.
        Resume Exit_Handler

    End Sub

End Class
