' Cascading category drop-downs and company profile navigation for the asset page. Choosing a
' Tier2 entry refills Tier3 with platforms from the Categorizations table for the Tier1 product
' and that version. Choosing a Tier3 platform refills Tier4 with that platform's DB values. A
' blank choice instead rebuilds Tier3 one level up and empties Tier4. The two profile buttons
' resolve the chosen manufacturer or supplier name to a CompanyID, leave search and lock values in
' Session for Company.aspx, and redirect there. Every handler traps errors only when Session
' Tracing is "False", and the trapped path exits quietly.
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub Tier2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        ' With Tracing set to anything other than "False" errors surface normally; otherwise any
        ' failure jumps to ErrHandler, leaving the lists filled as far as they got.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        ' An expired session sends the user to the login page before any list is touched.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oPlatformCmd
        Dim oPlatformRs = New ADODB.Recordset
        Dim sPlatform
        ' A version counts as chosen only when its value is non-blank after trimming; the
        ' single-space placeholder trims to length 0 and takes the Else branch.
        If Not IsNothing(Tier2.SelectedItem.Text()) And Trim(Tier2.SelectedItem.Value).Length <> 0 Then
            sPlatform = Tier2.SelectedItem.Text()
            Tier3.Items.Clear()
            Tier4.Items.Clear()
            ' Each child list is reseeded with a single-space item so the user can go back to no
            ' selection; that item fails the check above when picked.
            Tier3.Items.Add(" ")
            Tier4.Items.Add(" ")
            'use category info to populate tier3 categories
            oPlatformCmd = CreateObject("EasyAccess.biz")
            If Not IsNothing(Me.Company.SelectedItem) Then
                ' Quotes in every value are doubled so it stays inside its SQL literal, e.g. A'B
                ' becomes 'A''B'. AND binds tighter than OR, so a row matches either the module,
                ' product, version and company tests (company blank or equal to the selected one)
                ' or product and version with a company naming a group the logged-in agent belongs
                ' to. Group by Platform returns each platform once.
                oPlatformRs = oPlatformCmd.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(Me.Company.SelectedItem.Text(), "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) Group by Platform", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company selected, only rows with no company, or whose company names one
                ' of the agent's groups, qualify.
                oPlatformRs = oPlatformCmd.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) Group by Platform", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not oPlatformRs.EOF Then
                While Not oPlatformRs.EOF
                    ' Platform text serves as both display text and value, so
                    ' Tier3_SelectedIndexChanged can filter on it directly.
                    Tier3.Items.Add(New ListItem(oPlatformRs.Fields("Platform").Value, oPlatformRs.Fields("Platform").Value))
                    oPlatformRs.MoveNext()
                End While
            End If
            ' The recordset is closed and the component reference dropped on every successful
            ' path.
            oPlatformRs.Close()
            oPlatformCmd = Nothing
        Else
            ' Without a chosen version, Tier3 is rebuilt from every platform of the Tier1 product
            ' using the same company and group rules, and Tier4 is emptied afterwards with no
            ' blank item.
            Tier3.Items.Clear()
            Tier3.Items.Add("")
            'use category info to populate tier3 categories
            oPlatformCmd = CreateObject("EasyAccess.biz")
            If Not IsNothing(Me.Company.SelectedItem) Then
                oPlatformRs = oPlatformCmd.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And (Company = '" & Trim(Replace(Me.Company.SelectedItem.Text(), "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) Group by Platform", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                oPlatformRs = oPlatformCmd.EAGet("Categorizations", "Platform", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Tier1.SelectedItem.Text(), "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not oPlatformRs.EOF Then
                While Not oPlatformRs.EOF
                    Tier3.Items.Add(New ListItem(oPlatformRs.Fields("Platform").Value, oPlatformRs.Fields("Platform").Value))
                    oPlatformRs.MoveNext()
                End While
            End If
            oPlatformRs.Close()
            oPlatformCmd = Nothing
            Tier4.Items.Clear()
        End If
        ' Focus moves to Tier3 on both paths so the user continues down the cascade.
        SetFocus(Tier3)
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

    Private Sub Tier3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oVersionCmd
        Dim oVersionRs = New ADODB.Recordset
        Dim sVersion
        ' Same blank test as the Tier2 handler: the single-space placeholder counts as no
        ' platform.
        If Not IsNothing(Tier3.SelectedItem.Text()) And Trim(Tier3.SelectedItem.Value).Length <> 0 Then
            sVersion = Tier3.SelectedItem.Text()
            Tier4.Items.Clear()
            Tier4.Items.Add(" ")
            'use category info to populate tier4 categories
            oVersionCmd = CreateObject("EasyAccess.biz")
            ' Only Platform filters here, so DB values come from any product or version using that
            ' platform name; Distinct with ORDER BY gives each DB once, sorted.
            oVersionRs = oVersionCmd.EASelect("Select Distinct DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(sVersion), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oVersionRs.EOF Then
                While Not oVersionRs.EOF
                    Tier4.Items.Add(New ListItem(oVersionRs.Fields("DB").Value, oVersionRs.Fields("DB").Value))
                    oVersionRs.MoveNext()
                End While
            End If
            oVersionRs.Close()
            oVersionCmd = Nothing
        Else
            ' With no platform chosen, Tier3 is rebuilt from platforms of the current Tier2
            ' version alone and Tier4 is emptied.
            Tier3.Items.Clear()
            Tier3.Items.Add("")
            'use category info to populate tier3 categories
            oVersionCmd = CreateObject("EasyAccess.biz")
            oVersionRs = oVersionCmd.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oVersionRs.EOF Then
                While Not oVersionRs.EOF
                    Tier3.Items.Add(New ListItem(oVersionRs.Fields("Platform").Value, oVersionRs.Fields("Platform").Value))
                    oVersionRs.MoveNext()
                End While
            End If
            oVersionRs.Close()
            oVersionCmd = Nothing
            Tier4.Items.Clear()
        End If
        ' Focus goes to Tier4 on both paths, even when it was just emptied.
        SetFocus(Tier4)
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

    Private Sub MfgProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MfgProfile.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim sCompanyFirst As String
        Dim oCmd
        Dim oNewRS = New ADODB.Recordset
        Dim lCompanyID As Long
        Dim bLookupDone As Boolean
        ' A single-space entry means no manufacturer is chosen; the lookup is skipped but
        ' navigation to Company.aspx still happens.
        If MfgName.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            ' Company.aspx receives a partial-match clause, e.g. Acme becomes CompanyName Like
            ' '%Acme%'.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(MfgName.SelectedItem.Text(), "'", "''") & "%'")
            sCompanyFirst = MfgName.SelectedItem.Text()
            oCmd = CreateObject("EasyAccess.biz")
            ' The ID lookup uses the exact name, unlike the partial-match criteria stored above.
            oNewRS = oCmd.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(sCompanyFirst, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oNewRS.EOF Then
                oNewRS.MoveFirst()
                ' When several companies share the name, the first row's ID wins. When none match,
                ' RecordLockCompanyID keeps whatever value it already had.
                lCompanyID = oNewRS.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lCompanyID)
            End If
            oNewRS.Close()
            oCmd = Nothing
        End If
' Reached either normally or through Resume from ErrHandler.
LookupDone:
        bLookupDone = True
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        ' SaveDirtyData runs before the redirect, since Response.Redirect ends processing of this
        ' page.
        SaveDirtyData()
        Response.Redirect("Company.aspx")
        Exit Sub
ErrHandler:
        ' An error during the lookup resumes at LookupDone, so the user still reaches
        ' Company.aspx. bLookupDone stops an error raised after that point from looping back.
        If Not bLookupDone Then Resume LookupDone
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same flow as MfgProfile_Click, driven by the SupplierName list instead of MfgName.
    ''' </summary>
    Private Sub SupplierProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SupplierProfile.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim sCompanyFirst As String
        Dim oCmd
        Dim oNewRS = New ADODB.Recordset
        Dim lCompanyID As Long
        Dim bLookupDone As Boolean
        If SupplierName.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(SupplierName.SelectedItem.Text(), "'", "''") & "%'")
            sCompanyFirst = SupplierName.SelectedItem.Text()
            oCmd = CreateObject("EasyAccess.biz")
            ' Exact-name lookup; the first matching row supplies the CompanyID stored for
            ' Company.aspx.
            oNewRS = oCmd.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(sCompanyFirst, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oNewRS.EOF Then
                oNewRS.MoveFirst()
                lCompanyID = oNewRS.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lCompanyID)
            End If
            oNewRS.Close()
            oCmd = Nothing
        End If
LookupDone:
        bLookupDone = True
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        SaveDirtyData()
        Response.Redirect("Company.aspx")
        Exit Sub
ErrHandler:
        ' As in MfgProfile_Click, a lookup failure still leads to the redirect, while a later
        ' failure just exits.
        If Not bLookupDone Then Resume LookupDone
        Exit Sub
    End Sub

End Class
