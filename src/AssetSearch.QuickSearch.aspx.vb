Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports System.IO                                       'Used for Importing CSV (Text) Files
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports Microsoft.Reporting.WebForms

Partial Public Class AssetSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds one SQL WHERE-clause string from the asset search form, checks it with the late-bound
    ''' EasyAccess.biz object, saves it in session and rebinds the results grid. Date boxes are
    ''' checked first. Advanced and pre-saved criteria are then checked and wrapped in parentheses,
    ''' and each non-empty quick-search field is joined on with " And ". An empty result becomes
    ''' 1=1, the sort choice goes into session, and the whole string is checked once more. Only
    ''' after every check passes are the criteria and a reset page index written to session and
    ''' BindData called, so a rejected search leaves the stored session criteria as they were.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        'User has selected Paging on QuickSearch

        If Session("Tracing") = "False" Then
            ' Errors are trapped only when Tracing is exactly "False". A trapped error jumps to
            ' ExitSub and ends silently, so the session criteria may not be updated and BindData
            ' may not run.
            On Error GoTo ExitSub
        End If

        Dim strCriteria As String = ""
        Dim datCheckingDate As Date
        Dim strAND As String = " And "
        Dim objBiz As Object
        Dim strCheckingDate As String = ""
        Dim PreSavedSearchCriteria, QuickSearchCriteria, NewSearchCriteria, OrderBy, OrderCriteria As String


        'Check if the dates entered are valid
        If Not IsNothing(ReceivedDate) Then
            ' An empty box is allowed and only non-empty text that is not a date is rejected. Text
            ' of spaces only fails here, which is why the CDate calls further down cannot meet it.
            If Not IsDate(ReceivedDate.Text) And Not ReceivedDate.Text = "" Then
                ' The message is looked up in Application state by the session language plus the
                ' English sentence. A missing key puts empty text in the client-side box.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Received Date is not a proper date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(DeployedDate) Then
            If Not IsDate(DeployedDate.Text) And Not DeployedDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Deploy Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(SupportDate) Then
            If Not IsDate(SupportDate.Text) And Not SupportDate.Text = "" Then
                ' The SupportDate box is reported as the Audit Date and filters the AuditDate
                ' column further down.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'Check if the Advanced Search Criteria and PreSaved Search Criteria are valid
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            QuickSearchCriteria = AdvancedSearchCriteria.Text
            objBiz = CreateObject("EasyAccess.biz")
            ' OrElse means CheckCriteria is called only when IsPlainCriteria passes, and both must
            ' accept the text.
            If Not IsPlainCriteria(QuickSearchCriteria) OrElse Not objBiz.CheckCriteria("Asset", QuickSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                ' The grid is rebound before leaving even though the new criteria are rejected.
                ' The stored session criteria are not replaced.
                BindData()  'change 365 - SessionLost
                Exit Sub
            End If
        End If
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            ' strCriteria is still empty at this point, so this first branch is the one taken.
            If Len(strCriteria) < 1 Then
                ' The parentheses keep any Or inside the user's text from binding across the And
                ' that joins later conditions.
                strCriteria = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                strCriteria = strCriteria & " " & strAND & " (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        'Check if the Advanced Search Criteria and PreSaved Search Criteria are valid
        If Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            PreSavedSearchCriteria = PreSavedCriteria.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            ' The pre-saved entry's display text, not its value, is what gets checked and used as
            ' SQL.
            If Not IsPlainCriteria(PreSavedSearchCriteria) OrElse Not objBiz.CheckCriteria("Asset", PreSavedSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                BindData()  'change 365 - SessionLost
                Exit Sub
            End If
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) AndAlso Not Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            If Len(strCriteria) < 1 Then
                strCriteria = "(" & PreSavedCriteria.SelectedItem.Text & ")"
            Else
                strCriteria = strCriteria & " " & strAND & " (" & PreSavedCriteria.SelectedItem.Text & ")"
            End If
        End If

        'Append Quick Search Criteria
        If Trim(AssetID.Text).Length <> 0 Then
            If strCriteria = "" Then
                ' Like with % on both sides is a substring match. Single quotes are doubled, so
                ' PC'1 becomes Asset Like '%PC''1%'. A % or _ typed by the user still acts as a
                ' wildcard.
                strCriteria = "Asset Like '%" & Replace(Trim(AssetID.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "Asset Like '%" & Replace(Trim(AssetID.Text), "'", "''") & "%'"
            End If
        End If
        ' Location matches on the selected item's text, not its value.
        If Trim(Location.SelectedItem.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Location Like '%" & Replace(Trim(Location.SelectedItem.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "Location Like '%" & Replace(Trim(Location.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(ReceivedDate.Text).Length <> 0 Then
            datCheckingDate = CDate(ReceivedDate.Text)
            ' The parts are not zero-padded, so month 3, day 5 of year Y gives Y-3-5. CDate reads
            ' the text by the current culture.
            strCheckingDate = Year(datCheckingDate) & "-" & Month(datCheckingDate) & "-" & Day(datCheckingDate)
            If strCriteria = "" Then
                ' The range runs from 00:00:00 to 23:59:59, so any time on the chosen day matches,
                ' not just midnight.
                strCriteria = "(ReceivedDate >= '" & strCheckingDate & " 00:00:00' And ReceivedDate <= '" & strCheckingDate & " 23:59:59')"
            Else
                strCriteria = strCriteria & strAND & "(ReceivedDate >= '" & strCheckingDate & " 00:00:00' And ReceivedDate <= '" & strCheckingDate & " 23:59:59')"
            End If
        End If
        If Trim(DeployedDate.Text).Length <> 0 Then
            datCheckingDate = CDate(DeployedDate.Text)
            strCheckingDate = Year(datCheckingDate) & "-" & Month(datCheckingDate) & "-" & Day(datCheckingDate)
            If strCriteria = "" Then
                ' The DeployedDate box filters the DeployDate column, using the same whole-day
                ' range.
                strCriteria = "(DeployDate >= '" & strCheckingDate & " 00:00:00' and DeployDate <= '" & strCheckingDate & " 23:59:59')"
            Else
                strCriteria = strCriteria & strAND & "(DeployDate >= '" & strCheckingDate & " 00:00:00' and DeployDate <= '" & strCheckingDate & " 23:59:59')"
            End If

        End If
        If Trim(SupportDate.Text).Length <> 0 Then
            datCheckingDate = CDate(SupportDate.Text)
            strCheckingDate = Year(datCheckingDate) & "-" & Month(datCheckingDate) & "-" & Day(datCheckingDate)
            If strCriteria = "" Then
                strCriteria = "(AuditDate >= '" & strCheckingDate & " 00:00:00' and AuditDate <= '" & strCheckingDate & " 23:59:59')"
            Else
                strCriteria = strCriteria & strAND & "(AuditDate >= '" & strCheckingDate & " 00:00:00' and AuditDate <= '" & strCheckingDate & " 23:59:59')"
            End If
        End If
        ' Owner, Status, Priority and the backup asset use the item's Value with exact equality,
        ' unlike the substring matches on typed text.
        If Trim(Owner.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Owner = '" & Replace(Trim(Owner.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "Owner = '" & Replace(Trim(Owner.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(StatusDropDownList.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "Status = '" & Replace(Trim(StatusDropDownList.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Class and Type compare the selected item's display text exactly.
        If Not Trim(AssetClass.SelectedItem.Text) = "" Then
            If strCriteria = "" Then
                strCriteria = "Class = '" & Replace(Trim(AssetClass.SelectedItem.Text), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "Class = '" & Replace(Trim(AssetClass.SelectedItem.Text), "'", "''") & "'"
            End If
        End If
        If Not Trim(AssetType.SelectedItem.Text) = "" Then
            If strCriteria = "" Then
                strCriteria = "Type = '" & Replace(Trim(AssetType.SelectedItem.Text), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "Type = '" & Replace(Trim(AssetType.SelectedItem.Text), "'", "''") & "'"
            End If
        End If
        If Trim(Supplier.SelectedItem.Text).Length <> 0 Then
            If strCriteria = "" Then
                ' The Supplier list filters ManufacturerName by substring.
                strCriteria = "ManufacturerName Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "ManufacturerName Like '%" & Replace(Trim(Supplier.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(Priority.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Priority = '" & Replace(Trim(Priority.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "Priority = '" & Replace(Trim(Priority.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(AssetName.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "AssetName Like '%" & Replace(Trim(AssetName.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "AssetName Like '%" & Replace(Trim(AssetName.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(SerialNumber.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "SerialNumber Like '%" & Replace(Trim(SerialNumber.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "SerialNumber Like '%" & Replace(Trim(SerialNumber.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(BackUpDropDown.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "BackupAssetID = '" & Replace(Trim(BackUpDropDown.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAND & "BackupAssetID = '" & Replace(Trim(BackUpDropDown.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(PurchaseOrder.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "PurchaseOrder Like '%" & Replace(Trim(PurchaseOrder.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "PurchaseOrder Like '%" & Replace(Trim(PurchaseOrder.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(Comment.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Comments Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAND & "Comments Like '%" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(AdvancedSearchCriteria.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            Else
                strCriteria = strCriteria & strAND & "(" & Trim(AdvancedSearchCriteria.Text) & ")"
            End If
        End If
        ' An attribute filter keeps the assets whose AssetID appears in the Attribute table under
        ' module Asset with that attribute name.
        If Not IsNothing(AttributesList.SelectedItem) Then
            If Not Trim(AttributesList.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    ' A blank value matches any value of the attribute. Otherwise the
                    ' AttributeValue must also be equal. For example, attribute Colour with value
                    ' Red adds AttributeValue = 'Red'.
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        strCriteria = " AssetID in (Select EAModuleID as AssetID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Asset')"
                    Else
                        strCriteria = " AssetID in (Select EAModuleID as AssetID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Asset')"
                    End If
                Else
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        strCriteria = strCriteria & strAND & " AssetID in (Select EAModuleID as AssetID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Asset')"
                    Else
                        strCriteria = strCriteria & strAND & " AssetID in (Select EAModuleID as AssetID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Asset')"
                    End If
                End If
            End If
        End If

        'If such case that the Operator is 'Being very cautious' and the search card don't have any criteria, then return 1=1 as the search criteria
        If Trim(strCriteria) = "" Then
            ' 1=1 is true for every row, so an empty form searches all assets. It also keeps
            ' strCriteria non-empty for the final check.
            strCriteria = "1=1"
        End If

        ' Both sort lists must have text. Otherwise AssetSearchOrder keeps whatever it held from
        ' before.
        If Trim(SortBy.SelectedItem.Text).Length <> 0 And Trim(SortOrder.SelectedItem.Text).Length <> 0 Then
            OrderBy = Trim(SortBy.SelectedItem.Text)
            ' Only the exact text "Descending" gives DESC, and any other text gives ASC. For
            ' example, AssetName with Descending stores "AssetName DESC".
            If Trim(Trim(SortOrder.SelectedItem.Text)) = "Descending" Then
                OrderCriteria = "DESC"
            Else
                OrderCriteria = "ASC"
            End If
            OrderBy = OrderBy & " " & OrderCriteria
            ' Remove followed by Add just overwrites the session value.
            Session.Remove("AssetSearchOrder")
            Session.Add("AssetSearchOrder", OrderBy)
        End If

        ' The 1=1 fallback means this test is true every time it is reached.
        If Not Trim(strCriteria) = "" Then
            ' 1=2 is false for every row, so the combined condition matches nothing whatever the
            ' rest contains.
            NewSearchCriteria = strCriteria & " and 1=2"


            objBiz = CreateObject("EasyAccess.biz")

            ' This checks the full assembled string, including the quick-search fields that were
            ' never checked on their own.
            If Not objBiz.CheckCriteria("Asset", NewSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Search Criteria is invalid. Please use Valid SQL Where clause syntax.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                BindData()  'change 365 - SessionLost
                Exit Sub
            End If
        End If

        ' The criteria are saved only after every check passes, so a rejected search never
        ' replaces the stored criteria.
        Session.Remove("AssetSearchTabCriteria")
        Session.Add("AssetSearchTabCriteria", strCriteria)
        Session.Remove("AssetSearchDatagridPage")
        ' The session page and the grid's page are both reset to 0, so a new search starts on its
        ' first page and not on a page that may no longer exist.
        Session.Add("AssetSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0

        ' The grid is bound after the new criteria and page index are in session.
        BindData()


' Both the normal path and trapped errors end here.
ExitSub:

    End Sub
End Class
