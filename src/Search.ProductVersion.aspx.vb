Partial Public Class Search
    Inherits System.Web.UI.Page

    Sub LoadToolTip()
        'Purpose:   To load the tooptip
        'Inputs:    Nothing 
        'Outputs:   Nothing

        If Session("Language") = "English" Then
            IncidentID.ToolTip = "Please enter the IncidentID"
            QuickSearch.ToolTip = "Click here to perform the Search"
            SearchButton.ToolTip = "Current Page - Search Incidents"
            Incident.ToolTip = "Click here to create and update Incidents"
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            PriorityLabel.ToolTip = "Please select the Priority to search for"
            IncidentIDLabel.ToolTip = "Please enter the IncidentID to search for"
            AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
            ContactLabel.ToolTip = "Please select the Contact to search for"
            AssignedToLabel1.ToolTip = "Please select the Assigned To Group to search for"
            CompanyLabel.ToolTip = "Please select the Company to search for"
            StatusLabel1.ToolTip = "Please select the Status to search for"
            StartDateLabel.ToolTip = "Please select the Start date to search for"
            EndDateLabel.ToolTip = "Please select the End date to search for "
            SDate.ToolTip = "Please select the Start date to search for"
            EDate.ToolTip = "Please select the End date to search for"
            SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            DataGrid1.ToolTip = "Click on an Incident ID to go to that Incident"
        End If


    End Sub

    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Purpose: To select the Attribute Value for the selected Attribute  
        'Inputs:  sender, e 
        'Outputs: Results into the page 

        Dim dsData As DataSet
        Dim objBiz
        Dim objAttribute
        Dim drData As DataRow
        Dim attributeValue, attributeName

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            attributeValue = AttributesList.SelectedItem.Value
            attributeName = AttributesList.SelectedItem.Text
            'Clear the Values list and Set an blank entry
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")
            objAttribute = CreateObject("BizClass.NET")

            'The columns to select
            dsData = objAttribute.EASelect("Select Distinct AttributeValue FROM PreDefinedAttribute WHERE EAModule = 'Incident' and AttributeName = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' union select Distinct AttributeValue from Attribute WHERE EAModule = 'Incident'  and Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' ORDER BY AttributeValue ASC", Session("LoginType"), Session("LoginID"), Session.SessionID, False)

            ' Populate the datarow
            For Each drData In dsData.Tables(0).Rows
                ValuesList.Items.Add(New ListItem(drData.Item("AttributeValue").ToString, drData.Item("AttributeValue").ToString))
            Next
            'Garbage Collection
            dsData.Dispose()
            objAttribute = Nothing
        End If

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Purpose:  Filter the version list to get all the Version entry in the CategorizationTable for the selected Product 
        'Inputs:   sender, e 
        'Outputs:  Version List with all the Version entry in the CategorizationTable for the selected Product

        Dim dsGeneral As DataSet
        Dim objGeneral
        Dim drData As DataRow
        Dim strVersionDB As String = ""
        Dim intLoop As Integer
        Dim intCount As Integer
        Dim strFilter(4) As Object

        'Check to see if the Session is still active
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        strFilter(0) = Product.SelectedItem.Value
        ' Do the define of the Version list
        Version.Items.Clear()
        Version.Items.Add(" ")
        ' Do the define of the Platform list
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        ' Do the define of the Database list
        Database.Items.Clear()
        Database.Items.Add(" ")
        'Only proceed if an Product is selected
        If Not IsNothing(Product.SelectedItem) Then
            ' Do the define of the Version list
            Version.Items.Clear()
            Version.Items.Add(" ")

            'Create the business object
            objGeneral = CreateObject("BizClass.NET")
            'get the data
            dsGeneral = objGeneral.EAGet("Categorizations", "Version", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "')", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID, False)

            ' Populate the datarow
            For Each drData In dsGeneral.Tables(0).Rows
                If Not IsDBNull(drData.Item("Version")) Then
                    If strVersionDB <> drData.Item("Version").ToString Then
                        Version.Items.Add(drData.Item("Version").ToString)
                    End If
                    strVersionDB = drData.Item("Version").ToString
                End If
            Next
            'Garbage Collection
            dsGeneral.Dispose()
            objGeneral = Nothing
        End If

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Purpose:  Filter the Platform list to get all the platform entry in the CategorizationTable for the selected Version 
        'Inputs:   sender, e 
        'Outputs:  Platform List with all the Platform entry in the CategorizationTable for the selected Version

        Dim dsGeneral As DataSet
        Dim objGeneral
        Dim drData As DataRow
        Dim strPlatformDB As String = ""
        Dim intLoop As Integer
        Dim intCount As Integer
        Dim strFilter(4) As Object

        'Check to see if the Session is still active
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Do the define of the Platform list
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        ' Do the define of the Database list
        Database.Items.Clear()
        Database.Items.Add(" ")
        'Only proceed if a Product and a Version are selected
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then

            'Create the business object
            objGeneral = CreateObject("BizClass.NET")
            'get the data
            dsGeneral = objGeneral.EAGet("Categorizations", "Platform", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "')", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID, False)

            ' Populate the datarow
            For Each drData In dsGeneral.Tables(0).Rows
                If Not IsDBNull(drData.Item("Platform")) Then
                    If strPlatformDB <> drData.Item("Platform").ToString Then
                        Platform.Items.Add(drData.Item("Platform").ToString)
                    End If
                    strPlatformDB = drData.Item("Platform").ToString
                End If
            Next
            'Garbage Collection
            dsGeneral.Dispose()
            objGeneral = Nothing
        End If

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Purpose:  Filter the Database list to get all the Database entry in the CategorizationTable for the selected Platform 
        'Inputs:   sender, e 
        'Outputs:  Database List with all the Database entry in the CategorizationTable for the selected Platform

        Dim dsGeneral As DataSet
        Dim objGeneral
        Dim drData As DataRow
        Dim strDatabaseDB As String = ""
        Dim intLoop As Integer
        Dim intCount As Integer
        Dim strFilter(4) As Object

        'Check to see if the Session is still active
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        ' Do the define of the Database list
        Database.Items.Clear()
        Database.Items.Add(" ")
        'Only proceed if a Product, a Version and a Platform are selected
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then

            'Create the business object
            objGeneral = CreateObject("BizClass.NET")
            'get the data
            dsGeneral = objGeneral.EAGet("Categorizations", "DB", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "')", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID, False)

            ' Populate the datarow
            For Each drData In dsGeneral.Tables(0).Rows
                If Not IsDBNull(drData.Item("DB")) Then
                    If strDatabaseDB <> drData.Item("DB").ToString Then
                        Database.Items.Add(drData.Item("DB").ToString)
                    End If
                    strDatabaseDB = drData.Item("DB").ToString
                End If
            Next
            'Garbage Collection
            dsGeneral.Dispose()
            objGeneral = Nothing
        End If

        Exit Sub

ErrorHandler:
    End Sub


    Private Sub IncidentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentLookup.Click

        'Validate the data
        If Not IsNothing(IncidentID) Then
            'Check to see if the value is numeric
            If IsNumeric(IncidentID.Text) Then
                'Check to see if the value is greater than 0
                If Val(IncidentID.Text) <= 0 Then
                    Exit Sub
                End If

                Dim objIncidentID
                'Do a quick exit
                objIncidentID = IncidentID.Text()
                GoneOut()
                ClearDirtyData()

                ' Clear the stale record locking IncidentID 
                Session.Remove("RecordLockIncidentIDTryAndGetLock")

                ' Set the default IncidentID record locking value to be cleaned up by Incident
                Session.Add("RecordLockIncidentIDTryAndGetLock", objIncidentID)

                'Pass all the transfer OK
                Response.Redirect("Incident.aspx")
                Exit Sub
            End If
        End If

    End Sub


    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("HelpConsole.aspx")
    End Sub


    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
