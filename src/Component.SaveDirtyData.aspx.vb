' Code-behind for a component page that refills cascading category lists when a higher tier
' changes, and copies the form's entries into session state. Choosing a Tier2 item queries
' distinct platforms for that version into Tier3, and choosing a Tier3 item queries distinct DB
' values for that platform into Tier4. Both handlers run their SQL through a late-bound
' "EasyAccess.biz" object's EASelect, passing the login type, login ID and session ID from
' session. SaveDirtyData writes each non-blank control value to its own session key, and
' ClearDirtyData passes the clearing work to bizClass. Error handling in each routine is turned on
' only when Session("Tracing") equals "False".
Imports OpenSource
Imports System
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports ADODB


Partial Public Class c
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on a Tier2 change. It empties Tier3 and Tier4 because both depend on Tier2, then
    ''' refills Tier3 and leaves Tier4 holding only a blank entry until Tier3 is chosen.
    ''' </summary>
    Private Sub Tier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        ' When Session("Tracing") is exactly "False", a runtime error jumps to ErrorHandler, which
        ' only closes the recordset, so the error is swallowed. Any other value, including a
        ' missing key, leaves no handler and the error surfaces to ASP.NET.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn flag is treated as an expired session, and the user is sent to the
        ' login page with SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objBiz
        Dim rsEA As New Recordset
        ' The And mixes a Boolean with an Integer length. VB turns True into -1 and ands the bits,
        ' so the branch runs only when the text is not Nothing and the trimmed value has at least
        ' one character. Selecting the " " placeholder trims to length 0 and takes the Else
        ' branch.
        If (IsNothing(Tier2.SelectedItem.Text) = False And Trim(Tier2.SelectedItem.Value).Length) Then

            ' The query below is filtered by the item's display text, not by the value that was
            ' checked above.
            Dim Tier2Value = Tier2.SelectedItem.Text

            Tier3.Items.Clear()
            Tier4.Items.Clear()
            ' Each refilled list begins with a single-space item, so nothing real is preselected.
            ' Choosing that item later lands in the Else branch of the next handler.
            Tier3.Items.Add(" ")
            Tier4.Items.Add(" ")

            objBiz = CreateObject("EasyAccess.biz")
            ' Doubling single quotes keeps the version inside the SQL literal, so 10'A is sent as
            ' 10''A. Rows whose EAModule is 'Asset', empty or Null all qualify, and DISTINCT with
            ' ORDER BY gives each platform once, sorted.
            rsEA = objBiz.EASelect("Select Distinct Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2Value), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsEA.EOF <> True Then
                While Not rsEA.EOF
                    ' The Platform column is used as both the text and the value of each new item,
                    ' which is why the Tier3 handler can filter on the text.
                    Tier3.Items.Add(New ListItem(rsEA.Fields("Platform").Value, rsEA.Fields("Platform").Value))
                    rsEA.MoveNext()
                End While
            End If
            ' Closing here on the normal path means the check under ErrorHandler finds the
            ' recordset already closed and skips it.
            rsEA.Close()
            objBiz = Nothing
        Else
            ' Unlike the branch above, this empties the lists completely and adds no blank item,
            ' so Tier3 and Tier4 are left with no selection.
            Tier3.Items.Clear()
            Tier4.Items.Clear()
        End If

        ' Focus moves to the list that was just filled, so the user can pick the next tier.
        SetFocus(Tier3)

ErrorHandler:
        ' Normal flow also falls through to this label. The adStateOpen bit test stops a second
        ' Close after the one above, and on an error path it closes a recordset that was left open
        ' partway through the loop.
        If Not rsEA Is Nothing AndAlso (rsEA.State And ObjectStateEnum.adStateOpen) <> 0 Then rsEA.Close()
    End Sub

    ''' <summary>
    ''' Same pattern one level down: a Tier3 change refills only Tier4, with distinct DB values for
    ''' the chosen platform.
    ''' </summary>
    Private Sub Tier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objBiz
        Dim rsEA As New Recordset

        ' As in the Tier2 handler, the Boolean/length And is nonzero only for a non-Nothing text
        ' with a non-blank trimmed value.
        If (IsNothing(Tier3.SelectedItem.Text) = False And Trim(Tier3.SelectedItem.Value).Length) Then

            Dim Tier3Value = Tier3.SelectedItem.Text

            ' Only Tier4 depends on Tier3, so Tier2 and Tier3 are not touched.
            Tier4.Items.Clear()
            Tier4.Items.Add(" ")

            objBiz = CreateObject("EasyAccess.biz")
            ' Quotes in the platform are doubled before it is placed in the literal. The same
            ' EAModule filter as the platform query applies.
            rsEA = objBiz.EASelect("Select Distinct DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(Tier3Value), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsEA.EOF <> True Then
                While Not rsEA.EOF
                    Tier4.Items.Add(New ListItem(rsEA.Fields("DB").Value, rsEA.Fields("DB").Value))
                    rsEA.MoveNext()
                End While
            End If
            rsEA.Close()
            objBiz = Nothing
        Else
            Tier4.Items.Clear()
        End If

        ' Focus goes to Tier4 even when the Else branch has left it empty.
        SetFocus(Tier4)

ErrorHandler:
        ' Closes the recordset only if it is still open, which happens only when an error left it
        ' that way.
        If Not rsEA Is Nothing AndAlso (rsEA.State And ObjectStateEnum.adStateOpen) <> 0 Then rsEA.Close()
    End Sub

    ''' <summary>
    ''' Copies the current form into session keys. A field whose trimmed text is empty is skipped,
    ''' so any earlier session value for that field stays as it was rather than being cleared.
    ''' </summary>
    Private Sub SaveDirtyData()
        ' With this handler active, an error at any step jumps to the end. Fields saved before
        ' that step are kept and later fields are not written.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' When a record-lock ID is in session, it replaces the ComponentID session key before the
        ' form fields are copied.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            Session.Remove("ComponentID")
            Session.Add("ComponentID", Session("RecordLockComponentID"))
        End If
        ' Trim(...).Length is used as the condition, so any nonzero length counts as True. Remove
        ' followed by Add replaces the earlier entry under the same key.
        If (Trim(ComponentID.Text).Length) Then
            Session.Remove("Component_ComponentID")
            Session.Add("Component_ComponentID", ComponentID.Text)
        End If
        If (Trim(Comment.Text).Length) Then
            Session.Remove("Component_Comment")
            Session.Add("Component_Comment", Comment.Text)
        End If
        If (Trim(SerialNumber.Text).Length) Then
            Session.Remove("Component_SerialNumber")
            Session.Add("Component_SerialNumber", SerialNumber.Text)
        End If
        If (Trim(Model.Text).Length) Then
            Session.Remove("Component_Model")
            Session.Add("Component_Model", Model.Text)
        End If
        If (Trim(TagNumber.Text).Length) Then
            Session.Remove("Component_TagNumber")
            Session.Add("Component_TagNumber", TagNumber.Text)
        End If
        If (Trim(AuditDate.Text).Length) Then
            Session.Remove("Component_AuditDate")
            Session.Add("Component_AuditDate", AuditDate.Text)
        End If
        If (Trim(ReceivedDate.Text).Length) Then
            Session.Remove("Component_ReceivedDate")
            Session.Add("Component_ReceivedDate", ReceivedDate.Text)
        End If
        If (Trim(AvailabilityDate.Text).Length) Then
            Session.Remove("Component_AvailabilityDate")
            Session.Add("Component_AvailabilityDate", AvailabilityDate.Text)
        End If
        If (Trim(DeployedDate.Text).Length) Then
            Session.Remove("Component_DeployedDate")
            Session.Add("Component_DeployedDate", DeployedDate.Text)
        End If
        If (Trim(ReturnDate.Text).Length) Then
            Session.Remove("Component_ReturnDate")
            Session.Add("Component_ReturnDate", ReturnDate.Text)
        End If
        If (Trim(DisposalDate.Text).Length) Then
            Session.Remove("Component_DisposalDate")
            Session.Add("Component_DisposalDate", DisposalDate.Text)
        End If
        If (Trim(ComponentName.Text).Length) Then
            Session.Remove("Component_ComponentName")
            Session.Add("Component_ComponentName", ComponentName.Text)
        End If
        If (Trim(Location.Text).Length) Then
            Session.Remove("Component_Location")
            Session.Add("Component_Location", Location.Text)
        End If
        If (Trim(PartNumber.Text).Length) Then
            Session.Remove("Component_PartNumber")
            Session.Add("Component_PartNumber", PartNumber.Text)
        End If
        If (Trim(Version.Text).Length) Then
            Session.Remove("Component_Version")
            Session.Add("Component_Version", Version.Text)
        End If
        ' For the manufacturer and supplier lists, only the display text is stored, under
        ' Component_MfgName and Component_Supplier.
        If (Trim(MfgName.SelectedItem.Text).Length) Then
            Session.Remove("Component_MfgName")
            Session.Add("Component_MfgName", MfgName.SelectedItem.Text)
        End If
        If (Trim(SupplierName.SelectedItem.Text).Length) Then
            Session.Remove("Component_Supplier")
            Session.Add("Component_Supplier", SupplierName.SelectedItem.Text)
        End If

        ' The tier lists are checked for a selected item first, because the handlers above can
        ' leave them empty with nothing selected. Both the text and the value are stored.
        If (IsNothing(Tier1.SelectedItem) = False) Then
            If Trim(Tier1.SelectedItem.Text).Length Then
                Session.Remove("Component_Tier1_Text")
                Session.Add("Component_Tier1_Text", Tier1.SelectedItem.Text)
                Session.Remove("Component_Tier1_Value")
                Session.Add("Component_Tier1_Value", Tier1.SelectedItem.Value)
            End If
        End If
        If (IsNothing(Tier2.SelectedItem) = False) Then
            If Trim(Tier2.SelectedItem.Text).Length Then
                Session.Remove("Component_Tier2_Text")
                Session.Add("Component_Tier2_Text", Tier2.SelectedItem.Text)
                Session.Remove("Component_Tier2_Value")
                Session.Add("Component_Tier2_Value", Tier2.SelectedItem.Value)
            End If
        End If
        If (IsNothing(Tier3.SelectedItem) = False) Then
            If Trim(Tier3.SelectedItem.Text).Length Then
                Session.Remove("Component_Tier3_Text")
                Session.Add("Component_Tier3_Text", Tier3.SelectedItem.Text)
                Session.Remove("Component_Tier3_Value")
                Session.Add("Component_Tier3_Value", Tier3.SelectedItem.Value)
            End If
        End If
        If (IsNothing(Tier4.SelectedItem) = False) Then
            If Trim(Tier4.SelectedItem.Text).Length Then
                Session.Remove("Component_Tier4_Text")
                Session.Add("Component_Tier4_Text", Tier4.SelectedItem.Text)
                Session.Remove("Component_Tier4_Value")
                Session.Add("Component_Tier4_Value", Tier4.SelectedItem.Value)
            End If
        End If
        ' From here on, most list controls store a pair of keys, one ending _Text and one ending
        ' _Value, holding the selected item's label and its value.
        If (Trim(AssetID.SelectedItem.Text).Length) Then
            Session.Remove("Component_AssetID_Text")
            Session.Add("Component_AssetID_Text", AssetID.SelectedItem.Text)
            Session.Remove("Component_AssetID_Value")
            Session.Add("Component_AssetID_Value", AssetID.SelectedItem.Value)
        End If
        If (Trim(Status.SelectedItem.Text).Length) Then
            Session.Remove("Component_Status_Text")
            Session.Add("Component_Status_Text", Status.SelectedItem.Text)
            Session.Remove("Component_Status_Value")
            Session.Add("Component_Status_Value", Status.SelectedItem.Value)
        End If
        If (Trim(StatusReason.SelectedItem.Text).Length) Then
            Session.Remove("Component_StatusReason_Text")
            Session.Add("Component_StatusReason_Text", StatusReason.SelectedItem.Text)
            Session.Remove("Component_StatusReason_Value")
            Session.Add("Component_StatusReason_Value", StatusReason.SelectedItem.Value)
        End If
        If (Trim(Priority.SelectedItem.Text).Length) Then
            Session.Remove("Component_Priority_Text")
            Session.Add("Component_Priority_Text", Priority.SelectedItem.Text)
            Session.Remove("Component_Priority_Value")
            Session.Add("Component_Priority_Value", Priority.SelectedItem.Value)
        End If
        If (Trim(Impact.SelectedItem.Text).Length) Then
            Session.Remove("Component_Impact_Text")
            Session.Add("Component_Impact_Text", Impact.SelectedItem.Text)
            Session.Remove("Component_Impact_Value")
            Session.Add("Component_Impact_Value", Impact.SelectedItem.Value)
        End If
        If (Trim(ComponentClass.SelectedItem.Text).Length) Then
            Session.Remove("Component_ComponentClass_Text")
            Session.Add("Component_ComponentClass_Text", ComponentClass.SelectedItem.Text)
            Session.Remove("Component_ComponentClass_Value")
            Session.Add("Component_ComponentClass_Value", ComponentClass.SelectedItem.Value)
        End If
        If (Trim(Type.SelectedItem.Text).Length) Then
            Session.Remove("Component_Type_Text")
            Session.Add("Component_Type_Text", Type.SelectedItem.Text)
            Session.Remove("Component_Type_Value")
            Session.Add("Component_Type_Value", Type.SelectedItem.Value)
        End If
        If (Trim(Impact.SelectedItem.Text).Length) Then
            Session.Remove("Component_Impact_Text")
            Session.Add("Component_Impact_Text", Impact.SelectedItem.Text)
            Session.Remove("Component_Impact_Value")
            Session.Add("Component_Impact_Value", Impact.SelectedItem.Value)
        End If
        If (Trim(Supported.SelectedItem.Text).Length) Then
            Session.Remove("Component_Supported_Text")
            Session.Add("Component_Supported_Text", Supported.SelectedItem.Text)
            Session.Remove("Component_Supported_Value")
            Session.Add("Component_Supported_Value", Supported.SelectedItem.Value)
        End If
        If (Trim(OwnershipType.SelectedItem.Text).Length) Then
            Session.Remove("Component_OwnershipType_Text")
            Session.Add("Component_OwnershipType_Text", OwnershipType.SelectedItem.Text)
            Session.Remove("Component_OwnershipType_Value")
            Session.Add("Component_OwnershipType_Value", OwnershipType.SelectedItem.Value)
        End If
        ' These organization lists use keys with no underscore, such as ComponentCompany, and
        ' store only the text. Code that reads them back must use exactly these names.
        If (Trim(Company.SelectedItem.Text).Length) Then
            Session.Remove("ComponentCompany")
            Session.Add("ComponentCompany", Company.SelectedItem.Text)
        End If
        If (Trim(BusinessUnit.SelectedItem.Text).Length) Then
            Session.Remove("ComponentBusinessUnit")
            Session.Add("ComponentBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        If (Trim(ComponentSite.SelectedItem.Text).Length) Then
            Session.Remove("ComponentSite")
            Session.Add("ComponentSite", ComponentSite.SelectedItem.Text)
        End If
        If (Trim(Organization.SelectedItem.Text).Length) Then
            Session.Remove("ComponentOrganization")
            Session.Add("ComponentOrganization", Organization.SelectedItem.Text)
        End If
        If (Trim(Department.SelectedItem.Text).Length) Then
            Session.Remove("ComponentDepartment")
            Session.Add("ComponentDepartment", Department.SelectedItem.Text)
        End If
        If (Trim(AssignedTo.SelectedItem.Text).Length) Then
            Session.Remove("Component_AssignedTo_Text")
            Session.Add("Component_AssignedTo_Text", AssignedTo.SelectedItem.Text)
            Session.Remove("Component_AssignedTo_Value")
            Session.Add("Component_AssignedTo_Value", AssignedTo.SelectedItem.Value)
        End If
        ' The remaining text boxes follow the same skip-if-blank, replace-if-present rule as the
        ' fields at the top.
        If (Trim(DBID.Text).Length) Then
            Session.Remove("Component_DBID")
            Session.Add("Component_DBID", DBID.Text)
        End If
        If (Trim(SubmitDate.Text).Length) Then
            Session.Remove("Component_SubmitDate")
            Session.Add("Component_SubmitDate", SubmitDate.Text)
        End If
        If (Trim(SubmitDate.Text).Length) Then
            Session.Remove("Component_SubmitDate")
            Session.Add("Component_SubmitDate", SubmitDate.Text)
        End If
        If (Trim(LastModifiedDate.Text).Length) Then
            Session.Remove("Component_LastModifiedDate")
            Session.Add("Component_LastModifiedDate", LastModifiedDate.Text)
        End If
        If (Trim(LastModifiedBy.Text).Length) Then
            Session.Remove("Component_LastModifiedBy")
            Session.Add("Component_LastModifiedBy", LastModifiedBy.Text)
        End If

' Normal flow also reaches this label, which does nothing, so the routine simply ends.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Gives the clearing of the saved component data to bizClass instead of removing the session
    ''' keys here.
    ''' </summary>
    Private Sub ClearDirtyData()
        Dim objBiz As New bizClass

        ' ClearComponentDirtyData takes no arguments, so it must find the data to clear on its
        ' own.
        objBiz.ClearComponentDirtyData()

        objBiz = Nothing
    End Sub

End Class
