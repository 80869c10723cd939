Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Incident
    Inherits System.Web.UI.Page

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        'Declare a Variable
        Dim Result As Object
        ' When Tracing is "False", any runtime error jumps to L0 and the save ends without a
        ' message. Otherwise errors reach the caller.
        If Session("Tracing") = "False" Then On Error GoTo L0
        'See if a valid session is in edit and return if not
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' The login ID has its single quotes doubled before the check. A False result stops the
        ' method before any validation or saving.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            ' The message is looked up in Application state under a key made of the session
            ' language followed by the English text. It is then wrapped in a client-side MsgBox
            ' script written into the ErrorMessage label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Slots 0 to 255 each hold one "Column = value" assignment for EASave. Slots 10 and 23 are
        ' never set, and several others stay Nothing when their list has no usable selection.
        Dim myData(255)
        If IsNumeric(Duration.Text) = False And Trim(Duration.Text <> "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Duration)
            Exit Sub
        End If
        If IsNumeric(Sequence.Text) = False And Trim(Sequence.Text <> "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not the correct format. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If
        If Not IsNothing(StartDate.Text) And Not IsNothing(AssignedDate.Text) And AssignedDate.Text <> "" And StartDate.Text <> "" Then
            ' DateDiff counts seconds from start to assigned. A negative result means the start is
            ' later. For example, a start of 10:00 and an assigned time of 09:00 give -3600, which
            ' is rejected.
            If DateDiff("s", StartDate.Text, AssignedDate.Text) < 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Start Date is after the Assigned Date. Please correct.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(StartDate)
                Exit Sub
            End If
        End If
        ' When categorization is forced, an empty product caption blocks the save before any data
        ' is built.
        If Session("ForceCategorizations") = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "You must select a Categorization in order to save an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If
        ' With no contact chosen, the typed first and last names are joined by one space and
        ' stored as the contact. For example, "A" and "B" give ContactID = 'A B'.
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            myData(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            myData(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If
        ' Each text value has its single quotes doubled so it fits inside the quoted literal. For
        ' example, ab'c becomes ab''c.
        myData(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        myData(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        myData(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        myData(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        myData(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        myData(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"


        Dim priorityValue As Integer
        ' Priority is included only when the selected value parses as an integer under the
        ' invariant culture. It is written unquoted, so "3" gives Priority = 3. Otherwise slot 7
        ' stays empty.
        If Not IsNothing(Priority.SelectedItem) AndAlso Trim(Priority.SelectedItem.Value) <> "" _
            AndAlso Integer.TryParse(Trim(Priority.SelectedItem.Value), NumberStyles.Integer, CultureInfo.InvariantCulture, priorityValue) Then
            myData(7) = "Priority = " & priorityValue.ToString(CultureInfo.InvariantCulture)
        End If

        If Not IsNothing(Status.SelectedItem) AndAlso Trim(Status.SelectedItem.Text) <> "" Then
            myData(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        End If
        ' With no SLA selection, the default name is stored. The first list item, if any, is
        ' relabelled to match.
        If Not IsNothing(SLA.SelectedItem) Then
            myData(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            myData(9) = "SLAName = 'Default SLA'"
            If SLA.Items.Count > 0 Then SLA.Items(0).Text = "Default SLA"
        End If

        '10 Was Scope

        If Not IsNothing(Product.SelectedItem) Then
            ' A value of a single space marks "no choice" and is stored as an empty string rather
            ' than the space. The same rule applies to Version, Platform and Database below.
            If Product.SelectedItem.Value = " " Then
                myData(11) = "Product = ''"
            Else
                myData(11) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value = " " Then
                myData(12) = "Version = ''"
            Else
                myData(12) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value = " " Then
                myData(13) = "Platform = ''"
            Else
                myData(13) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value = " " Then
                myData(14) = "DB = ''"
            Else
                myData(14) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        myData(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        ' StartDate and ResolutionDate are always written as NULL. The StartDate box is used only
        ' by the date check above.
        myData(16) = "StartDate = NULL"
        myData(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        myData(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                myData(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                myData(19) = "AssignedTo = ''"
            End If
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                myData(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                myData(20) = "AssignedToGroup = ''"
            End If
        End If
        If Not IsNothing(ServiceType.SelectedItem) AndAlso ServiceType.SelectedItem.Text <> " " Then
            myData(21) = "ServiceType = '" & Replace(ServiceType.SelectedItem.Text, "'", "''") & "'"
        Else
            myData(21) = "ServiceType = ''"
        End If

        myData(22) = "ResolutionDate  = NULL"
        ' When the IncidentID box holds a value, the Submitter box is kept. Otherwise the current
        ' login becomes the submitter.
        If IncidentID.Text <> "" And Not IsNothing(IncidentID) Then
            myData(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
        Else
            myData(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                ' The asset is stored by its item Value, while company and the other lists store
                ' the item Text.
                myData(25) = "IncidentAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                myData(25) = "IncidentAssetID = ''"
            End If
        End If
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                myData(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                myData(26) = "CompanyName = ''"
            End If
        Else
            myData(26) = "CompanyName = ''"
        End If

        If Not IsNothing(Impact.SelectedItem) AndAlso Trim(Impact.SelectedItem.Text) <> "" Then
            myData(27) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
        End If
        If Not IsNothing(Urgency.SelectedItem) AndAlso Trim(Urgency.SelectedItem.Text) <> "" Then
            myData(28) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(Sequence.Text) <> "" And Not IsNothing(Sequence) Then
            ' Sequence is written unquoted as a number. Non-numeric text was already rejected by
            ' the earlier check.
            myData(29) = "Sequence = " & Replace(Sequence.Text, "'", "''")
        Else
            myData(29) = "Sequence = NULL"
        End If

        ' The Submitter box is updated only after myData is built, so this assignment does not
        ' change what is saved here.
        Submitter.Text = Session("LoginID")
        Dim LoginID As String
        LoginID = Session("LoginID")

        Dim objEA
        objEA = CreateObject("BizClass.NET")
        Dim CurrentID As Integer
        ' EASave inserts the assembled assignments into the Incident table and returns the new
        ' IncidentID.
        CurrentID = objEA.EASave("Incident", "IncidentID", myData, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEA = Nothing

        objEA = CreateObject("BizClass.NET")
        ' The new row's ID is replaced by its negative. For example, 42 becomes -42.
        Result = objEA.EASQL("Update Incident Set IncidentID = -" & CurrentID & " Where IncidentID = " & CurrentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEA = Nothing
        ' A result of -1 from EASQL is reported as an expired licence. Any other result clears the
        ' unsaved form data held for the incident.
        If Result = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current Incident License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' The rows have been updated. Now ensure you have no "dirty" data
            Call ClearDirtyData()
        End If
' Error target for the On Error jump above. Reaching it ends the method.
L0:
    End Sub

    ''' <summary>
    ''' Reloads the quick ticket page from the start.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub

    ''' <summary>
    ''' Sends the user to the agent lookup page.
    ''' </summary>
    Private Sub AgentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLookup.Click
        Response.Redirect("AgentLookup.aspx")
    End Sub

End Class
