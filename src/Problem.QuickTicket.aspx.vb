Partial Public Class Problem
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

#End Region

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        ' When Tracing is "False", errors jump to PROC_ERR. Response.Redirect ends the response by
        ' raising ThreadAbortException, which is why PROC_ERR skips that exception and shows no
        ' message for it.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '---------------------------------------------------------------------------------
        'Check incident create permission
        '---------------------------------------------------------------------------------
        If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident")) Then

            ' The message text is looked up in Application state under the session language
            ' followed by the English sentence. It is then written into ErrorMessage as a
            ' client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If
        '---------------------------------------------------------------------------------
        'get user input and save the new incident 
        '---------------------------------------------------------------------------------
        Dim lActualProblemID As Object
        Dim objBiz As Object
        ' Each slot holds one "Column = value" fragment for EASave. Slots 10, 21 and 23 are never
        ' set, and slots 7, 8 and 11 to 14 stay empty when their conditions fail.
        Dim arrColumns(0 To 255) As Object
        Dim rs As New ADODB.Recordset
        ' A non-numeric Sequence stops the save before any column is built. The categorization
        ' check applies only when ForceCategorizations is "Enabled".
        If Not IsNumeric(Sequence.Text) And Trim(Sequence.Text <> "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not the correct format. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If Session("ForceCategorizations") = "Enabled" Then
                If Trim(Product.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & "You must select a Categorization in order to save an Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        ' With no contact chosen, the ID is built from the names, so "Ann" and "O'Neil" give
        ' ContactID = 'Ann O''Neil'.
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            arrColumns(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            arrColumns(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If
        arrColumns(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        arrColumns(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        arrColumns(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        arrColumns(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        arrColumns(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        arrColumns(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        If Not IsNothing(Priority.SelectedItem) Then
            Dim lPriority As Integer
            ' The priority is written unquoted only if the trimmed text parses as an integer. For
            ' example, " 3 " gives Priority = 3, while "High" leaves slot 7 unset.
            If Integer.TryParse(Trim(Priority.SelectedItem.Text), lPriority) Then arrColumns(7) = "Priority = " & lPriority.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' A blank status leaves slot 8 unset instead of writing an empty string.
        If Not IsNothing(Status.SelectedItem) AndAlso Not Trim(Status.SelectedItem.Text) = "" Then arrColumns(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        If Not IsNothing(SLA.SelectedItem) Then
            arrColumns(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            arrColumns(9) = "SLAName = 'Default SLA'"
            ' With nothing selected, the SLA is saved as "Default SLA" and the first list entry is
            ' relabelled to match.
            If SLA.Items.Count > 0 Then SLA.Items(0).Text = "Default SLA"
        End If

        ' The lone blank " " entry is saved as an empty string, while no selection at all leaves
        ' the slot unset. Version, Platform and Database follow the same rule.
        If Not IsNothing(Product.SelectedItem) Then
            If Product.SelectedItem.Value <> " " Then
                arrColumns(11) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                arrColumns(11) = "Product = ''"
            End If
        End If
        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value <> " " Then
                arrColumns(12) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                arrColumns(12) = "Version = ''"
            End If
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value <> " " Then
                arrColumns(13) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                arrColumns(13) = "Platform = ''"
            End If
        End If
        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value <> " " Then
                arrColumns(14) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                arrColumns(14) = "DB = ''"
            End If
        End If
        arrColumns(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        ' StartDate and, below, ResolutionDate are always written as NULL for a new ticket.
        arrColumns(16) = "StartDate = NULL"
        arrColumns(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        arrColumns(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        ' The assignee and group are saved from the item Text, not the Value.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                arrColumns(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                arrColumns(19) = "AssignedTo = ''"
            End If
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                arrColumns(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                arrColumns(20) = "AssignedToGroup = ''"
            End If
        End If
        arrColumns(22) = "ResolutionDate  = NULL"
        ' When ProblemID already has text, the Submitter box's current text is kept. Otherwise the
        ' logged-in agent is recorded.
        If ProblemID.Text <> "" And Not IsNothing(ProblemID) Then
            arrColumns(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
        Else
            arrColumns(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If
        ' The blank test uses the asset Text, but the stored ID comes from the item Value.
        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                arrColumns(25) = "ProblemAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                arrColumns(25) = "ProblemAssetID = ''"
            End If
        End If
        ' No selection and a blank company both store an empty CompanyName.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                arrColumns(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                arrColumns(26) = "CompanyName = ''"
            End If
        Else
            arrColumns(26) = "CompanyName = ''"
        End If


        ' This runs after slot 24 is built, so it affects only what the page shows next.
        Submitter.Text = Session("LoginID")
        Dim lRet As Integer
        Dim LoginID As String = Session("LoginID")
        objBiz = CreateObject("EasyAccess.biz")
        ' The value EASave returns is used as the ProblemID in the update that follows.
        lRet = objBiz.EASave("Problem", "ProblemID", arrColumns, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        objBiz = CreateObject("EasyAccess.biz")
        ' The saved row's ProblemID is negated. For example, lRet 42 gives "Update Problem Set
        ' ProblemID = -42 Where ProblemID = 42".
        lActualProblemID = objBiz.EASQL("Update Problem Set ProblemID = -" & lRet & " Where ProblemID = " & lRet, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        ' A result of -1 shows the licence message and skips ClearDirtyData.
        If lActualProblemID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current Incident License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ClearDirtyData()
        Exit Sub
PROC_ERR:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Incident could not be saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' The redirect drops this postback's form values and loads QuickTicket.aspx fresh.
    ''' </summary>
    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub

    Private Sub AgentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLookup.Click
        Response.Redirect("AgentLookup.aspx")
    End Sub

End Class
