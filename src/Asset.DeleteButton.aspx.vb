' Runs the asset page's delete flow as a two-step confirmation: Delete turns its own button into
' an "Are you sure?" prompt and enables Yes and No, No restores the button, and Yes does the
' removal. Yes checks the Delete permission again. It then uses a late-bound COM business object
' to remove the asset, its components and its finance, attribute, schedule, association and
' attachment rows, and to detach its licenses. It may write an audit row, deletes the attachment
' folder and publishes a timestamp in Application state before redirecting. SetLoginView enables
' tabs and buttons from permission checks and from whether a record lock is held in Session.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Imports Crystal = CrystalDecisions
Imports CrystalShared = CrystalDecisions.Shared
Imports CrystalReports = CrystalDecisions.CrystalReports
Imports CrystalReportsEngine = CrystalDecisions.CrystalReports.Engine

Partial Class Asset
    Inherits System.Web.UI.Page


    Private Sub DeleteAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAsset.Click

        ' The error trap is installed only when Tracing is exactly "False". Any other value leaves
        ' no handler, so errors surface instead of silently jumping to TrapError.
        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        ' A missing LoggedIn entry means the session has expired, so the user is sent back to
        ' login before any permission lookup.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID is passed with single quotes doubled, the escaping SQL string literals use.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
        Else
            ' permission message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to Delete an Asset.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Returning here leaves the Delete button as it was, so no confirmation prompt
            ' appears.
            Return
        End If

        ' An empty DBID means no asset is loaded, so there is nothing to confirm.
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Asset to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' change the Delete button
        DeleteAsset.Text = Application(Session("Language") & " Are you sure?")
        ' With Delete disabled, the next click can only be Yes or No. The actual deletion happens
        ' in Yes_Click, and No_Click reverses this state.
        DeleteAsset.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

        Exit Sub
TrapError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Only restores the button state set by DeleteAsset_Click; no data is touched.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' change the Delete button
        DeleteAsset.Text = Application(Session("Language") & " Delete")
        DeleteAsset.Enabled = True
        No.Enabled = False
        Yes.Enabled = False

        Exit Sub
TrapError:
        Exit Sub

    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Yes arrives as its own postback, so the permission is checked again rather than relying
        ' on the earlier click.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
        Else
            ' permission message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to Delete an Asset.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        Dim rs = New ADODB.Recordset
        Dim oEAObject As Object
        Dim sID As Object
        Dim vBusObj As Object
        Dim vReturn As Object
        Dim sSQL As String
        Dim AssetFolderUNC As String

        ClearDirtyData()

        ' the record id goes into filters and a folder path, so only a whole number is accepted
        Dim lAssetDBID As Long
        ' If parsing fails, the handler exits before any deletion: "12a" deletes nothing, while
        ' "42" continues. The filters below still concatenate DBID.Text, not lAssetDBID.
        If Not Long.TryParse(DBID.Text, lAssetDBID) Then
            Exit Sub
        End If

        sID = DBID.Text
        ' Each step creates a fresh late-bound object and releases it by setting it to Nothing.
        ' The vReturn and vBusObj results are never inspected, so a failing step does not stop the
        ' ones after it.
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vReturn = .DeleteAsset(sID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        ' delete the components
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            ' Components are matched on the quoted AssetID text rather than DBID, so this step
            ' depends on the AssetID field holding the loaded asset's value.
            vReturn = .deleteAssetComponent("ComponentAssetID = '" & Replace(AssetID.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vBusObj = .EADelete("Finance", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vBusObj = .EADelete("Attribute", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vBusObj = .EADelete("Schedule", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        ' associations
        sSQL = "(EAModule = 'Asset' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & DBID.Text & ")"
        ' The filter covers associations in both directions. For DBID 42 it matches rows with
        ' EAModuleID = 42 and rows with AssociatedEAModuleID = 42, each paired with the Asset
        ' module.
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vBusObj = .EADelete("Association", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        ' update the licenses
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            ' Licenses are not deleted. Their AssetID and AssetName become Null, leaving them
            ' unassigned.
            vBusObj = .EASQL("Update IndividualLicense Set AssetID = Null, AssetName = Null where AssetID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        ' attachments
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            vBusObj = .EADelete("Attachments", "EAModule = 'Asset' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        oEAObject = Nothing

        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots but only the first six are filled with "field = value"
            ' strings. The whole array is handed to EASave.
            Dim aAuditArray(255) As Object

            aAuditArray(0) = "ID = " & DBID.Text
            aAuditArray(1) = "AuditField = 'Delete Asset'"
            aAuditArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aAuditArray(3) = "Action = 'Delete'"
            aAuditArray(4) = "EAModule = 'Asset'"
            Dim dtNow As Date = Now
            ' Month, day and time parts are not zero-padded, so 9:07:04 on the fifth of March
            ' comes out as "-3-5 9:7:4" after the year.
            aAuditArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            oEAObject = CreateObject("EasyAccess.biz")
            With oEAObject
                vBusObj = .EASave("Audit", "AuditID", aAuditArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            oEAObject = Nothing
        End If

        AssetFolderUNC = Session("AttachmentUNC")
        ' From here on, errors are ignored. A missing folder or locked file therefore still lets
        ' the timestamp, cleanup and redirect run.
        On Error Resume Next

        ' Avoids a doubled or missing separator: "\\share\files\" and "\\share\files" both become
        ' "\\share\files\Asset42" for DBID 42.
        If Right(AssetFolderUNC, 1) = "\" Then
            AssetFolderUNC = AssetFolderUNC & "Asset" & DBID.Text
        Else
            AssetFolderUNC = AssetFolderUNC & "\Asset" & DBID.Text
        End If

        ' delete the folder on the NAS, and files in it
        Kill(AssetFolderUNC & "\*.*")
        ' RmDir removes only an empty directory, so the files are killed first. A remaining
        ' subfolder makes it fail silently under Resume Next.
        RmDir(AssetFolderUNC)

        ' set the assets timestamp
        Application.Lock()
        ' Both Application values are written inside one Lock/UnLock pair, so other requests never
        ' see a new timestamp with the old submitter.
        Application("AssetDBTimestamp") = Now

        ' Request with a key searches the request collections, which here finds the session cookie
        ' value.
        Application("AssetSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        ' clear the info
        Clear_Info()

        ' reset the search datagrid page number and reload the page
        Session.Remove("AssetSearchDatagridPage")
        ' Resetting the page to "0" makes the search grid start on its first page after the
        ' redirect.
        Session.Add("AssetSearchDatagridPage", "0")
        ' The redirect reloads Asset.aspx fresh, so the deleted record's values are not posted
        ' back.
        Response.Redirect("Asset.aspx")

        Exit Sub
TrapError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes the single component whose ID is stored in Session "ComponentToDelete", inserted
    ''' unquoted into the filter. The bRet result is not examined.
    ''' </summary>
    Private Sub RemoveYes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If
        Dim rs = New ADODB.Recordset
        Dim oEAObject As Object
        Dim bRet As Boolean

        ClearDirtyData()

        ' delete the selected component
        oEAObject = CreateObject("EasyAccess.biz")
        With oEAObject
            bRet = .deleteAssetComponent("ComponentID = " & Session("ComponentToDelete"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        End With
        oEAObject = Nothing


        Exit Sub
TrapError:
        Exit Sub
    End Sub

    Private Sub RemoveNo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        ' Declining removal only drops the highlighted component marker; nothing is deleted.
        Session.Remove("HighlightedComponentID")

        Exit Sub
TrapError:
        Exit Sub

    End Sub

    Public Sub SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo TrapError
        End If

        If Session("LoginType") = "Contact" Then
            ' do nothing
        End If

        ' Without Read, the search button and every tab are disabled.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            ' do nothing
        Else
            SearchButton.Enabled = False
            Assets.Enabled = False
            Components.Enabled = False
            Attributes.Enabled = False
            Financing.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            AssetAttachments.Enabled = False
            Audit.Enabled = False
            Licenses.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            ' do nothing
        Else
            Attributes.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") Then
            ' do nothing
        Else
            SaveAsset.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
            ' do nothing
        Else
            DeleteAsset.Enabled = False
        End If

        ' Create being absent disables Save, but Modify re-enables it here, so Save is usable with
        ' either permission.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Asset") Then
            SaveAsset.Enabled = True
        End If

        ' This runs after the permission checks and overrides them for the child-data tabs. With a
        ' record lock in Session they are all enabled, even where Read was missing; without one
        ' they are all disabled.
        If Session("RecordLockAssetID") Is Nothing Then

            Components.Enabled = False
            Attributes.Enabled = False
            Financing.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            AssetAttachments.Enabled = False
            Audit.Enabled = False
            Licenses.Enabled = False
        Else
            Components.Enabled = True
            Attributes.Enabled = True
            Financing.Enabled = True
            Schedule.Enabled = True
            Associations.Enabled = True
            AssetAttachments.Enabled = True
            Audit.Enabled = True
            Licenses.Enabled = True
        End If

        Exit Sub
TrapError:
        Exit Sub
    End Sub

End Class
