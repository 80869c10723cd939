' Prepares the asset association page on every request, working entirely from Session and
' Application values and from late-bound business objects made with CreateObject. Three dropdowns
' are filled once from those objects, then the association grids are bound, a highlighted row is
' restored and, on first load, a locked association record is copied into the edit fields. When an
' asset is locked, related records of several kinds are counted to label each link. The order
' matters: the lists must be filled before the record is loaded, because selection works by
' finding matching item text.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.MANAGED.EasyAccess
Imports ADODB
Imports System
Imports System.Drawing

Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the page from Session state. With Tracing set to "False", any failing step jumps to
    ''' ErrorTrap at the end, so every step after the failure is skipped without a message.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ' Contact logins are sent back to their console page before any data is loaded.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

        ErrorMessage.Text = ""

        Dim MyObject As Object
        Dim MyRecordset As New Recordset
        Dim MyDataset As DataSet

        'Update Page Title if this page is for a particular Associateed Asset
        If Not IsNothing(Session("CurrentAsset")) Then
          ' Application holds text keyed by language plus phrase, so a Language of "English" reads
          ' the key "English Associations for Asset".
          AssociationLabel.Text = Application.Item(Session("Language") & " Associations for Asset") & " " & Session("CurrentAsset")
          PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description of Asset") & " " & Session("CurrentAsset")
        Else
          'Update Page Title if this process page is for Global Associations
          AssociationLabel.Text = Application.Item(Session("Language") & " Asset Associations")
        End If

        ' Tooltips and translation run only on the first request, not on postbacks.
        If Not IsPostBack Then LoadTooltips()
        If Session("Language") <> "English" And IsPostBack = False Then Translate()

        ' The lists are filled only while empty, so an existing list is never duplicated. The
        ' leading blank item gives an unselected state that later IndexOf lookups can fall back
        ' from.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            AssociatedEAModule.Items.Add(" ")
            MyObject = CreateObject("EasyAccess.biz")
            ' EAGet takes the table, columns, filter, a row limit of 100, the sort order and the
            ' caller's login identity. Only modules with status 'Licensed' are offered, and one
            ' pass fills both module lists.
            MyRecordset = MyObject.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is called only when the recordset is not empty, and the loop then reads
            ' until EOF.
            If MyRecordset.EOF = False Then MyRecordset.MoveFirst()

            Do While MyRecordset.EOF = False
                EAModule.Items.Add(MyRecordset.Fields("EAModule").Value)
                AssociatedEAModule.Items.Add(MyRecordset.Fields("EAModule").Value)
                MyRecordset.MoveNext()
            Loop

            MyRecordset.Close()
            MyObject = Nothing
        End If

        If AssociationType.Items.Count < 1 Then
            AssociationType.Items.Add(" ")
            MyObject = CreateObject("EasyAccess.biz")
            ' The column argument carries its own Where clause and a UNION, so each stored pair is
            ' listed in both directions. A row with primary type "Parent" and secondary type
            ' "Child" yields two items: "Parent" storing "Child" as its value, and "Child" storing
            ' "Parent".
            MyRecordset = MyObject.EAGet("AssociationType", "PrimaryAssociationType as C1, SecondaryAssociationType as C2 from AssociationType Where Status = 'Valid' and (EAModule = 'Asset' or EAModule = 'Global') union Select SecondaryAssociationType as C1, PrimaryAssociationType as C2", "Status = 'Valid' and (EAModule = 'Asset' or EAModule = 'Global')", 100, "C1, C2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyRecordset.EOF = False Then MyRecordset.MoveFirst()

            Do While MyRecordset.EOF = False
                ' Each item is added, then its Text and Value are overwritten through index Count
                ' - 1. This makes C1 the shown text and C2 the hidden value.
                AssociationType.Items.Add(MyRecordset.Fields("C1").Value)
                AssociationType.Items(AssociationType.Items.Count - 1).Text = MyRecordset.Fields("C1").Value
                AssociationType.Items(AssociationType.Items.Count - 1).Value = MyRecordset.Fields("C2").Value
                MyRecordset.MoveNext()
            Loop

            MyRecordset.Close()
            MyObject = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            MyObject = CreateObject("EasyAccess.biz")
            ' Status choices come from a separate call scoped to "Association" rather than from
            ' EAGet.
            MyRecordset = MyObject.getStatusList("Association", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyRecordset.EOF = False Then MyRecordset.MoveFirst()

            Do While MyRecordset.EOF = False
                Status.Items.Add(MyRecordset.Fields("Status").Value)
                MyRecordset.MoveNext()
            Loop

            MyRecordset.Close()
            MyObject = Nothing
        End If

        ' The saved page index is applied before BindData so that the bound page matches the one
        ' the user last viewed.
        If Not IsNothing(Session("AssetAssociationsPageIndex")) Then DataGrid1.CurrentPageIndex = Session("AssetAssociationsPageIndex")
        BindData()

        If Not IsNothing(Session("HighlightedAssetAssociationID")) Then
          ' The session value is a row position within the current grid page, not a database key.
          ' If that page has fewer rows, SelectedItem is Nothing and the colouring lines fail.
          DataGrid1.SelectedIndex = Session("HighlightedAssetAssociationID")
          DataGrid1.SelectedItem.BackColor = Color.Gray
          DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        ' A locked association is loaded into the form only on the first request, so postbacks
        ' keep the user's edits.
        If Not IsNothing(Session("RecordLockAssetAssociationID")) And Not IsPostBack = True Then
            MyObject = CreateObject("EasyAccess.biz")
            ' Val turns the stored ID into a number, so a non-numeric value becomes 0. The row
            ' limit of 1 fetches just that association.
            MyRecordset = MyObject.EAGet("Association", "*", "AssociationID =" & Val(Session("RecordLockAssetAssociationID")), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyRecordset.EOF = False Then MyRecordset.MoveFirst()

            If MyRecordset.EOF = False Then
                'Load Global Associations
                If Session("AssetAssociationOrder") = "Primary" Then
                    If Not IsDBNull(MyRecordset.Fields("AssociatedEAModuleID").Value) Then AssociatedID.Text = MyRecordset.Fields("AssociatedEAModuleID").Value
                    ' FindByText returns Nothing when no item has that text. IndexOf then gives
                    ' -1, and the list is left with no selection.
                    If Not IsDBNull(MyRecordset.Fields("EAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(MyRecordset.Fields("EAModule").Value))
                    If Not IsDBNull(MyRecordset.Fields("PrimaryDescription").Value) Then AssociatedDescription.Text = MyRecordset.Fields("PrimaryDescription").Value

                    If Not IsDBNull(MyRecordset.Fields("Description").Value) Then Description.Text = MyRecordset.Fields("Description").Value
                    If Not IsDBNull(MyRecordset.Fields("SecondaryDescription").Value) Then PrimaryDescription.Text = MyRecordset.Fields("SecondaryDescription").Value
                    If Not IsDBNull(MyRecordset.Fields("EAModuleID").Value) Then EAModuleID.Text = MyRecordset.Fields("EAModuleID").Value
                    ' The type is matched on item text, which is the C1 column, so either
                    ' direction of a pair can match.
                    If Not IsDBNull(MyRecordset.Fields("PrimaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(MyRecordset.Fields("PrimaryAssociationType").Value))

                    If Not IsDBNull(MyRecordset.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(MyRecordset.Fields("Status").Value))

                Else
                    If Not IsDBNull(MyRecordset.Fields("EAModuleID").Value) Then AssociatedID.Text = MyRecordset.Fields("EAModuleID").Value
                    If Not IsDBNull(MyRecordset.Fields("AssociatedEAModule").Value) Then AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByText(MyRecordset.Fields("AssociatedEAModule").Value))
                    If Not IsDBNull(MyRecordset.Fields("SecondaryDescription").Value) Then AssociatedDescription.Text = MyRecordset.Fields("SecondaryDescription").Value

                    If Not IsDBNull(MyRecordset.Fields("Description").Value) Then Description.Text = MyRecordset.Fields("Description").Value
                    If Not IsDBNull(MyRecordset.Fields("PrimaryDescription").Value) Then PrimaryDescription.Text = MyRecordset.Fields("PrimaryDescription").Value
                    If Not IsDBNull(MyRecordset.Fields("AssociatedEAModuleID").Value) Then EAModuleID.Text = MyRecordset.Fields("AssociatedEAModuleID").Value
                    If Not IsDBNull(MyRecordset.Fields("SecondaryAssociationType").Value) Then AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByText(MyRecordset.Fields("SecondaryAssociationType").Value))

                    If Not IsDBNull(MyRecordset.Fields("Status").Value) Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(MyRecordset.Fields("Status").Value))
                End If

            End If

            MyRecordset.Close()
            MyObject = Nothing
            ' The loaded ID is kept in AssociationDBID, and the buttons switch to modify and
            ' delete wording. Yes, No and the two fields that identify the linked record are
            ' disabled, so only the other fields can change.
            AssociationDBID.Text = Session("RecordLockAssetAssociationID")
            AddAssociation.Text = Application.Item(Session("Language") & " Modify Association")
            DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
            Yes.Enabled = False
            No.Enabled = False
            EAModuleID.Enabled = False
            AssociatedEAModule.Enabled = False

        End If

        ' The second grid is bound only on postback, after its saved page index has been restored.
        If Page.IsPostBack Then
            If Not IsNothing(Session("AssetAssociationsDatagrid2PageIndex")) Then Datagrid2.CurrentPageIndex = Session("AssetAssociationsDatagrid2PageIndex")
            BindData2()
        End If

        ' This runs after the locked record is loaded, so any values it restores replace the ones
        ' just read.
        If Not Page.IsPostBack Then RestoreDirtyData()

        ' Counts are rebuilt on every request while an asset is locked. Each count uses a fresh
        ' object, capped at 999 rows, and the dataset is disposed afterwards.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            MyDataset = New DataSet

            If Not IsNothing(Session("CurrentAsset")) Then
                'Get quantity of Components owned by this Asset
                MyObject = CreateObject("BizClass.NET")
                ' Single quotes in the asset name are doubled so they stay inside the SQL string
                ' literal. The component count depends on CurrentAsset, and its label text is
                ' fixed English rather than an Application lookup.
                MyDataset = MyObject.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' A link label is styled and given text only when rows exist; with zero rows it is
                ' left as it was. One row gives "1 Component" and three rows give "3 Components".
                If MyDataset.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Color.DarkBlue
                    Components.Font.Bold = True
                    If MyDataset.Tables(0).Rows.Count = 1 Then Components.Text = MyDataset.Tables(0).Rows.Count & " Component" Else Components.Text = MyDataset.Tables(0).Rows.Count & " Components"
                End If

                MyDataset.Dispose()
                MyObject = Nothing
            End If

            'Get quantity of Licenses owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            ' Licenses are matched on an AssetID column, unlike the EAModule and EAModuleID pair
            ' used by most of the counts below.
            MyDataset = MyObject.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Val(Session("RecordLockAssetID")), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = Color.DarkBlue
                Licenses.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Licenses.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License") Else Licenses.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Attributes owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            MyDataset = MyObject.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Val(Session("RecordLockAssetID")), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Attributes.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute") Else Attributes.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Finances owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            MyDataset = MyObject.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Val(Session("RecordLockAssetID")), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Color.DarkBlue
                Finances.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Finances.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance") Else Finances.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Schedules owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            MyDataset = MyObject.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Val(Session("RecordLockAssetID")), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Color.DarkBlue
                Schedule.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Schedule.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule") Else Schedule.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Associations owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            ' Associations are counted from both sides: rows where the asset is the owning module
            ' and rows where it is the associated one.
            MyDataset = MyObject.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Val(Session("RecordLockAssetID")) & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Val(Session("RecordLockAssetID")) & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Associations.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association") Else Associations.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Attachments owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            MyDataset = MyObject.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Val(Session("RecordLockAssetID")), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Attachments.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment") Else Attachments.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If

            MyDataset.Dispose()
            MyObject = Nothing

            'Get quantity of Audits owned by this Asset
            MyObject = CreateObject("BizClass.NET")
            ' Audits are keyed on a column named ID rather than EAModuleID.
            MyDataset = MyObject.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Val(Session("RecordLockAssetID")), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataset.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = Color.DarkBlue
                Audit.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then Audit.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit") Else Audit.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
            End If

            MyDataset.Dispose()
            MyObject = Nothing
        End If

' Execution simply ends at this label, so an error leaves the page with whatever had been set
' before it occurred.
ErrorTrap:

    End Sub

End Class
