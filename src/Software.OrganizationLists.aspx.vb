' Fills cascading dropdowns on the software page: a business unit fills the site list, a site
' fills organizations, an organization fills departments, and a department fills the AssignedTo
' contacts. Each step also resets the lists below it, so no lower selection from an earlier parent
' survives. Every lookup goes through the EAGet method of a COM object, passing a table, columns,
' a filter, a 9999-row cap, a sort order and the session's login type, login ID and session ID.
' Navigation buttons run SaveDirtyData before redirecting, LockSoftware disables editing and sets
' a session flag, and CreateNewSoftware resets session state for a new record.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Win32
Imports ADODB
Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the business unit changes. It rebuilds SoftwareSite from the Site rows of that
    ''' unit and blanks Organization and Department, because their old entries belonged to the
    ''' previous unit.
    ''' </summary>
    Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object,
                                                        ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged

        ' Errors jump to PageError, which exits quietly, only when Tracing is exactly "False". Any
        ' other value, including a missing one, lets errors propagate so they can be seen.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' A missing LoggedIn value means the session has expired, so the user is sent back to
        ' login instead of querying with empty credentials.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As New ADODB.Recordset
        Dim I, ObjBiz As Object
        Dim strBusinessUnitName As String
        I = 0
        strBusinessUnitName = BusinessUnit.SelectedItem.Text

        ' A blank selection leaves SoftwareSite holding only the placeholder row with value 0.
        If Trim(strBusinessUnitName) = "" Then
            SoftwareSite.Items.Clear()
            SoftwareSite.Items.Add(" ")
            SoftwareSite.Items(0).Text = " "
            SoftwareSite.Items(0).Value = 0
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) And Trim(strBusinessUnitName) <> "" Then
            Dim strSite As String = ""
            SoftwareSite.Items.Clear()
            SoftwareSite.Items.Add(" ")
            SoftwareSite.Items(0).Text = " "
            SoftwareSite.Items(0).Value = 0

            I = 0
            ObjBiz = CreateObject("EasyAccess.biz")
            ' Single quotes in the unit name are doubled, so a name like O'Neil stays inside the
            ' quoted filter literal. Sites come back sorted by name, capped at 9999 rows.
            RS = ObjBiz.EAGet("Site", "SiteID, SiteName", _
                                  "BusinessUnitName = '" & Replace(Trim(strBusinessUnitName), "'", "''") & "'", _
                                  9999, "SiteName Asc", _
                                   Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF = False Then
                Call RS.MoveFirst()
                While RS.EOF = False
                    If Not IsDBNull(RS.Fields("SiteName").Value) Then
                        I = I + 1
                        SoftwareSite.Items.Add(RS.Fields("SiteName").Value)
                        SoftwareSite.Items(I).Text = RS.Fields("SiteName").Value
                        SoftwareSite.Items(I).Value = RS.Fields("SiteID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            ' The recordset is closed and the object reference dropped on each pass, so nothing is
            ' held across postbacks.
            RS.Close()
            ObjBiz = Nothing

        End If
        ' Lower levels are reset here whether or not a unit was chosen, because any organization
        ' or department picked earlier no longer matches.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        SetFocus(SoftwareSite)

PageError:
        Exit Sub


    End Sub

    ''' <summary>
    ''' Runs when the site changes. It fills Organization with that site's organizations and always
    ''' empties Department.
    ''' </summary>
    Private Sub SoftwareSite_SelectedIndexChanged(ByVal sender As Object,
                                                        ByVal e As System.EventArgs) Handles SoftwareSite.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim RS As New ADODB.Recordset
        Dim I, ObjBiz As Object
        Dim strSiteName As String
        I = 0
        strSiteName = SoftwareSite.SelectedItem.Text

        ' Uses the same placeholder-plus-index pattern as the site list: placeholder at 0 with
        ' value 0, and fetched organizations from index 1 with OrganizationID as the value.
        If Not IsNothing(SoftwareSite.SelectedItem.Text) And Trim(strSiteName) <> "" Then

            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            I = 0
            ObjBiz = CreateObject("EasyAccess.biz")
            RS = ObjBiz.EAGet("Organization", "OrganizationID, OrganizationName", _
                             "SiteName = '" & Replace(Trim(strSiteName), "'", "''") & "'", _
                             9999, "OrganizationName Asc", _
                             Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF = False Then
                Call RS.MoveFirst()
                While RS.EOF = False
                    If Not IsDBNull(RS.Fields("OrganizationName").Value) Then
                        I = I + 1
                        Organization.Items.Add(RS.Fields("OrganizationName").Value)
                        Organization.Items(I).Text = RS.Fields("OrganizationName").Value
                        Organization.Items(I).Value = RS.Fields("OrganizationID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            ObjBiz = Nothing

        End If

        ' Don't continue on to clear fields when Initial Load......This Resets the first Load Value and screw up the form
        If Trim(strSiteName) = "" Then
            ' For a blank site the placeholder becomes an item with empty text and an empty value,
            ' not the value-0 placeholder used when a site is chosen.
            Organization.Items.Clear()
            Organization.Items.Add(New ListItem("", ""))
        End If

        ' Department is cleared on every site change, so a department from another site cannot
        ' stay selected.
        Department.Items.Clear()
        Department.Items.Add(New ListItem("", ""))

        SetFocus(Organization)

PageError:
        Exit Sub

    End Sub
 
    ''' <summary>
    ''' Runs when the organization changes. It fills Department from the Department rows whose
    ''' OrganizationName matches, using the same quoting, cap and index pattern as the other lists.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As Object,
                                                        ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As New ADODB.Recordset
        Dim I, ObjBiz As Object
        Dim strOrganizationName As String
        I = 0
        strOrganizationName = Organization.SelectedItem.Text

        If Not IsNothing(Organization.SelectedItem.Text) And Trim(strOrganizationName) <> "" Then

            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            I = 0
            ObjBiz = CreateObject("EasyAccess.biz")
            RS = ObjBiz.EAGet("Department", "DepartmentID, DepartmentName", _
                                  "OrganizationName = '" & Replace(Trim(strOrganizationName), "'", "''") & "'", _
                                  9999, "DepartmentName Asc", _
                                   Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' A null DepartmentName row is skipped without moving I, so each added item gets the
            ' DepartmentID of its own row.
            If RS.EOF = False Then
                Call RS.MoveFirst()
                While RS.EOF = False
                    If Not IsDBNull(RS.Fields("DepartmentName").Value) Then
                        I = I + 1
                        Department.Items.Add(RS.Fields("DepartmentName").Value)
                        Department.Items(I).Text = RS.Fields("DepartmentName").Value
                        Department.Items(I).Value = RS.Fields("DepartmentID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            ObjBiz = Nothing

        End If

        ' Don't continue on to clear fields when Initial Load......This Resets the first Load Value and screw up the form
        If Trim(strOrganizationName) = "" Then
            ' A blank organization leaves Department holding one empty item with an empty value.
            Department.Items.Clear()
            Department.Items.Add(New ListItem("", ""))
        End If

        SetFocus(Department)

PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Runs when the department changes. It builds the AssignedTo list from Contact rows that match
    ''' the whole chosen chain: company, business unit, site, organization and department.
    ''' </summary>
    Private Sub Department_SelectedIndexChanged(ByVal sender As Object,
                                                        ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As New ADODB.Recordset
        Dim I, ObjBiz As Object
        Dim strBusinessUnitName As String
        Dim strCompany As String
        Dim strSoftwareSite, strOrganizationName As String
        Dim strDepartmentName As String
        I = 0
        ' All five selections are read as text, because the contact filter compares them against
        ' name columns rather than ID columns.
        strBusinessUnitName = BusinessUnit.SelectedItem.Text
        strCompany = Company.SelectedItem.Text
        strSoftwareSite = SoftwareSite.SelectedItem.Text
        strOrganizationName = Organization.SelectedItem.Text
        strDepartmentName = Department.SelectedItem.Text

        ' AssignedTo is reset on every department change. Its placeholder gets text only, because
        ' contacts are identified by ContactID text.
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "


        If Not IsNothing(Department.SelectedItem) And Trim(strDepartmentName) <> "" Then

            I = 0
            ObjBiz = CreateObject("EasyAccess.biz")
            ' Each level except company also matches NULL. A contact with no site recorded, for
            ' example, is listed under every site of its company and unit. Only the company name
            ' is trimmed; the other names are used as they stand.
            RS = ObjBiz.EAGet("Contact", "ContactID", _
                                 "CompanyName = '" & Replace(Trim(strCompany), "'", "''") & "' and " & _
                                 "(BusinessUnitName = '" & Replace(strBusinessUnitName, "'", "''") & "' OR BusinessUnitName IS NULL )" & _
                                  "and (SiteName = '" & Replace(strSoftwareSite, "'", "''") & "'OR SiteName IS NULL) and " & _
                                  "(OrganizationName = '" & Replace(strOrganizationName, "'", "''") & "' OR OrganizationName IS NULL) and " & _
                                  "(DepartmentName = '" & Replace(strDepartmentName, "'", "''") & "' OR DepartmentName IS NULL)", _
                                  9999, "ContactID Asc", _
                                  Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = False Then
                Call RS.MoveFirst()
                While RS.EOF = False
                    If Not IsDBNull(RS.Fields("ContactID").Value) Then
                        I = I + 1
                        ' Adding the ContactID as a string sets both the item's text and its value
                        ' to that ID, so no separate value is assigned.
                        AssignedTo.Items.Add(RS.Fields("ContactID").Value)
                        AssignedTo.Items(I).Text = RS.Fields("ContactID").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            ObjBiz = Nothing
        End If

        SetFocus(AssignedTo)

PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' SaveDirtyData runs before the redirect so it happens before the user leaves for the password
    ''' page.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")
PageError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Makes the record read-only by disabling every editable field and both the save and delete
    ''' buttons.
    ''' </summary>
    Public Sub LockSoftware()
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SoftwareName.Enabled = False
        Status.Enabled = False
        TagNumber.Enabled = False
        ModelNumber.Enabled = False
        StatusReason.Enabled = False
        SerialNumber.Enabled = False
        PartNumber.Enabled = False
        AssignedTo.Enabled = False
        Tier1.Enabled = False
        Tier2.Enabled = False
        Tier3.Enabled = False
        Tier4.Enabled = False
        AuditDate.Enabled = False
        Company.Enabled = False
        BusinessUnit.Enabled = False
        SoftwareSite.Enabled = False
        Organization.Enabled = False
        Department.Enabled = False
        SaveSoftware.Enabled = False
        DeleteSoftware.Enabled = False

        ' Track software locked status so that the page knows when exit/redirect to not warn user of unsaved data warning.
        Session.Remove("SoftwareLocked")
        Session.Add("SoftwareLocked", "True")


PageError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' As with the other navigation buttons, SaveDirtyData runs before leaving for the audit page.
    ''' </summary>
    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SaveDirtyData()

        Response.Redirect("SoftwareAudit.aspx")
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs when the status changes. It rebuilds StatusReason with the reasons stored for that
    ''' status in the Software module, sorted alphabetically.
    ''' </summary>
    Private Sub Status_SelectedIndexChanged(ByVal sender As Object,
                                                        ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RS As New ADODB.Recordset
        Dim I, ObjBiz As Object
        Dim StrStatus As String
        I = 0
        StrStatus = Status.SelectedItem.Text

        ' StatusReason is cleared before the check, so choosing a blank status leaves only the
        ' blank placeholder.
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = " "

        If Not IsNothing(Status.SelectedItem) And Trim(StrStatus) <> "" Then

            I = 0
            ObjBiz = CreateObject("EasyAccess.biz")
            ' The EAModule = 'Software' condition keeps reasons defined for other modules out of
            ' this page's list.
            RS = ObjBiz.EAGet("StatusReason", "Reason", _
                                  "Status = '" & Replace(StrStatus, "'", "''") & "' AND EAModule = 'Software'", _
                                  9999, "Reason Asc", _
                                  Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RS.EOF Then
                RS.MoveFirst()
                While Not RS.EOF
                    If Not IsDBNull(RS.Fields("Reason").Value) Then
                        I = I + 1
                        ' Adding Reason as a string makes it both the text and the value of the
                        ' item. Null reasons are skipped without moving I.
                        StatusReason.Items.Add(RS.Fields("Reason").Value)
                        StatusReason.Items(I).Text = RS.Fields("Reason").Value
                    End If
                    RS.MoveNext()
                End While
            End If
            RS.Close()
            ObjBiz = Nothing


        End If

        SetFocus(StatusReason)
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Starts a new software record. It flags the session, clears the form and its dirty-data
    ''' tracking, disables links to child pages and drops the record-lock keys, then reloads
    ''' Software.aspx.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' Ensure that user is warned and forced to save after
        ' clear_info() process is executed.

        Session.Remove("CreateNewSoftware")
        ' CreateNewSoftware is set before Clear_Info runs so the session shows a new record in
        ' progress, which is what makes the user get warned and have to save.
        Session.Add("CreateNewSoftware", "True")
        Clear_Info()
        ClearDirtyData()

        ' Disable child page links that do not work until save software is completed
        Components.Enabled = False
        ' These child pages need a saved software record, so their links stay disabled until a
        ' save has happened.
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        SoftwareAttachments.Enabled = False
        Audit.Enabled = False

        ' Clear current SoftwareID, SoftwareID Datarecordlock
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        ' Both lock keys are removed so the new record does not inherit the lock or the SoftwareID
        ' of the record that was open before.
        Session.Remove("RecordlockSoftwareID")

        SaveSoftware.Text = "Save Software"
        ' The reload starts Software.aspx fresh from the session state set above.
        Response.Redirect("Software.aspx")

PageError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' SaveDirtyData runs before the redirect to the attributes page.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SaveDirtyData()


        Response.Redirect("SoftwareAttributes.aspx")

PageError:
        Exit Sub
    End Sub
    ''' <summary>
    ''' SaveDirtyData runs before the redirect to the schedule page.
    ''' </summary>
    Private Sub Schedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Schedule.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SaveDirtyData()

        Response.Redirect("SoftwareSchedule.aspx")

PageError:
        Exit Sub

    End Sub
     
    ''' <summary>
    ''' SaveDirtyData runs before the redirect to the attachments page.
    ''' </summary>
    Private Sub SoftwareAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftwareAttachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        SaveDirtyData()

        Response.Redirect("SoftwareAttachments.aspx")

PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Unlike the other navigation buttons, this one goes straight to the console without calling
    ''' SaveDirtyData and without any error trapping.
    ''' </summary>
    Private Sub SoftwareConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

End Class
