' Code-behind for a component form: it resets the page to a blank new-record state and starts a
' confirmed delete. The Clear button empties the form, loads fresh dropdown lists through a COM
' business object, then redirects back to Component.aspx. Clearing also removes the session keys
' for the current component and its record lock, puts the Save button back to its save caption and
' disables Delete until a record is loaded. Delete checks permission and that a record is loaded,
' then hands off to the Yes and No controls for confirmation.
Imports System
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls

Partial Public Class c
    Inherits System.Web.UI.Page

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ' The error handler is armed only when tracing is the string "False". With any other
        ' value, errors are not caught here and go up to ASP.NET.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        'Clear all values
        ClearData()
        ' Runs after ClearData, so it sees controls that are already blank.
        ClearDirtyData()

        'reload page
        Response.Redirect("Component.aspx", False)
        ' Redirecting with False skips the thread abort that ending the response would cause.
        ' CompleteRequest then lets the pipeline jump to the end of the request.
        Context.ApplicationInstance.CompleteRequest()
        ' Keeps a successful run from falling into the error handler below.
        Exit Sub

ErrHandler:
        WriteToErrorLog("Component.aspx.ClearButton_Click", Err.Description, Err.Number)
    End Sub

    ''' <summary>
    ''' Blanks every input, puts each dropdown back to item 0 and rebuilds the hierarchy lists.
    ''' Lists that are only reset at index 0 must already hold at least one item, or Items(0)
    ''' throws.
    ''' </summary>
    Private Sub ClearData()

        ComponentID.Text = ""
        Comment.Text = ""
        SerialNumber.Text = ""
        Model.Text = ""
        TagNumber.Text = ""
        AuditDate.Text = ""
        ReceivedDate.Text = ""
        AvailabilityDate.Text = ""
        DeployedDate.Text = ""
        ReturnDate.Text = ""
        DisposalDate.Text = ""
        ComponentName.Text = ""
        Location.Text = ""
        PartNumber.Text = ""
        Version.Text = ""
        ' Item 0 acts as the blank entry: its text is emptied and it is selected.
        SupplierName.SelectedIndex = 0
        SupplierName.Items(0).Text = ""
        MfgName.Items(0).Text = ""
        MfgName.SelectedIndex = 0

        AssetID.Items(0).Text = ""
        AssetID.SelectedIndex = 0

        Status.Items(0).Text = ""
        Status.SelectedIndex = 0

        StatusReason.Items(0).Text = ""
        StatusReason.SelectedIndex = 0

        Priority.Items(0).Text = ""
        Priority.SelectedIndex = 0

        Impact.Items(0).Text = ""
        Impact.SelectedIndex = 0

        Supported.Items(0).Text = ""
        Supported.SelectedIndex = 0

        OwnershipType.Items(0).Text = ""
        OwnershipType.SelectedIndex = 0

        ' The Tier lists can be empty, so a blank item is added first to make Items(0) and
        ' SelectedIndex = 0 valid.
        If Tier1.Items.Count = 0 Then
            Tier1.Items.Add("")
        End If
        Tier1.Items(0).Text = ""
        Tier1.SelectedIndex = 0

        If Tier2.Items.Count = 0 Then
            Tier2.Items.Add("")
        End If
        Tier2.Items(0).Text = ""
        Tier2.SelectedIndex = 0

        If Tier3.Items.Count = 0 Then
            Tier3.Items.Add("")
        End If
        Tier3.Items(0).Text = ""
        Tier3.SelectedIndex = 0

        If Tier4.Items.Count = 0 Then
            Tier4.Items.Add("")
        End If
        Tier4.Items(0).Text = ""
        Tier4.SelectedIndex = 0

        ComponentClass.Items(0).Text = ""
        ComponentClass.SelectedIndex = 0

        Type.Items(0).Text = ""
        Type.SelectedIndex = 0

        DBID.Text = ""
        Submitter.Text = ""
        SubmitDate.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        ' Captions come from Application entries keyed by the session language plus a phrase. For
        ' example, "English" gives "English Save".
        SaveComponent.Text = Application(Session("Language") & " Save")
        ' No record is loaded after clearing, so there is nothing to delete.
        DeleteComponent.Enabled = False

        ' Dropping these keys releases this session's hold on the record-lock and
        ' current-component state.
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordLockCompentID")

        Session.Remove("CurrentComponent")

        ComponentsLabel.Text = Application(Session("Language") & " Component")

        Dim rs As New ADODB.Recordset

        'Company dropdown
        Company.Items.Clear()
        ' The blank entry has an empty value, so an unset company posts back as an empty string.
        Company.Items.Add(New ListItem("", ""))


        Dim obj As Object
        ' A new business object is created for each list and released after its recordset is
        ' closed.
        obj = CreateObject("EasyAccess.biz")
        ' The filter "1=1" returns all companies, up to 99999 rows, sorted by name.
        rs = obj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            While Not rs.EOF
                Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                rs.MoveNext()
            End While
        End If
        rs.Close()
        obj = Nothing

        ' BusinessUnit dropdown
        Dim BusinessUnitCount As Integer
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        ' This blank entry has value 0, which matches the "= 0 or Is Null" filters used below for
        ' "no parent".
        BusinessUnit.Items(0).Value = 0

        BusinessUnitCount = 0

        obj = CreateObject("EasyAccess.biz")
        ' The company is now blank, so only business units with no company are offered.
        rs = obj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                    ' The counter tracks the index of the item just added. Index 0 is the blank,
                    ' so rows A, null, B end up as items 1 and 2. The null row is skipped and
                    ' never takes an index.
                    BusinessUnitCount = BusinessUnitCount + 1
                    BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(BusinessUnitCount).Text = rs.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(BusinessUnitCount).Value = rs.Fields("BusinessUnitID").Value
                End If
                rs.MoveNext()
            End While
        End If
        rs.Close()
        obj = Nothing
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        ' Site dropdown
        Dim SiteCount As Integer
        ComponentSite.Items.Clear()
        ComponentSite.Items.Add(" ")
        ComponentSite.Items(0).Text = " "
        ComponentSite.Items(0).Value = 0

        SiteCount = 0

        obj = CreateObject("EasyAccess.biz")
        ' Only sites with neither a business unit nor a company are listed, matching the blank
        ' parents above.
        rs = obj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("SiteName").Value) Then
                    SiteCount = SiteCount + 1
                    ComponentSite.Items.Add(rs.Fields("SiteName").Value)
                    ComponentSite.Items(SiteCount).Text = rs.Fields("SiteName").Value
                    ComponentSite.Items(SiteCount).Value = rs.Fields("SiteID").Value
                End If

                rs.MoveNext()
            End While

        End If
        rs.Close()
        obj = Nothing
        If ComponentSite.Items.Count < 1 Then
            ComponentSite.Items.Add(New ListItem(" ", 0))
        End If

        ' Organization dropdown
        Dim OrganizationCount As Integer
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        OrganizationCount = 0

        obj = CreateObject("EasyAccess.biz")
        ' Organizations must have no site, no business unit and no company.
        rs = obj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                    OrganizationCount = OrganizationCount + 1
                    Organization.Items.Add(rs.Fields("OrganizationName").Value)
                    Organization.Items(OrganizationCount).Text = rs.Fields("OrganizationName").Value
                    Organization.Items(OrganizationCount).Value = rs.Fields("OrganizationID").Value
                End If
                rs.MoveNext()
            End While
        End If
        rs.Close()
        obj = Nothing
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        ' Department dropdown
        Dim DepartmentCount As Integer
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        DepartmentCount = 0

        obj = CreateObject("EasyAccess.biz")
        ' Departments must have none of the four parent levels set.
        rs = obj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                    DepartmentCount = DepartmentCount + 1
                    Department.Items.Add(rs.Fields("DepartmentName").Value)
                    Department.Items(DepartmentCount).Text = rs.Fields("DepartmentName").Value
                    Department.Items(DepartmentCount).Value = rs.Fields("DepartmentID").Value
                End If

                rs.MoveNext()
            End While

        End If
        rs.Close()
        obj = Nothing
        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        'AssignedTo dropdown
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            If Session("LoginType") = "Contact" Then
                ' A contact login sees only its own ContactID. Single quotes are doubled so the ID
                ' fits inside a quoted filter literal.
                rs = obj.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = obj.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' The recordset is sorted here, after it is fetched, because getContactList takes no
            ' sort argument.
            rs.Sort = "ContactID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    ' The ContactID serves as both the text and the value of each item.
                    AssignedTo.Items.Add(New ListItem(rs.Fields("ContactID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            obj = Nothing
        End If

    End Sub

    ''' <summary>
    ''' First step of a two-step delete. It only prepares the Yes and No controls and changes no
    ''' data.
    ''' </summary>
    Private Sub DeleteComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        ' The permission is checked against the "Asset" area with the "Delete" action.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
            ' The message is sent to the browser as a VBScript MsgBox inside the ErrorMessage
            ' control, with localized text and a title taken from the session.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to delete a Component.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Check if component has been selected
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Component to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else
            Yes.Enabled = True
            No.Enabled = True
            DeleteComponent.Text = Application(Session("Language") & " Are you sure?")
            ' The button turns into a disabled "Are you sure?" prompt, so the choice can only go
            ' through Yes or No.
            DeleteComponent.Enabled = False
        End If

        Exit Sub

ErrHandler:
        WriteToErrorLog("Component.aspx.DeleteComponent_Click", Err.Description, Err.Number)
    End Sub

End Class
