Imports ADODB
Partial Public Class AssetAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves edits to the attribute row identified by DBID. It checks the entry fields, builds
    ''' column assignments and sends them to EAUpdate. It then reloads the attribute list, resets
    ''' the entry fields and rebinds the grid through BindData.
    ''' </summary>
    Private Sub ModifyAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim DBIDValue As Long
        Dim Criteria(255) As Object
        Dim EasyAccess As Object
        Dim AttributeOBJ As New Recordset
        Dim tempDate As String

        ' Each failed check writes a client-side VBScript MsgBox into ErrorMessage and exits, so
        ' nothing is updated. The message text is looked up in Application under the language name
        ' plus the English phrase.
        If Trim(Attribute.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If

        If Trim(AttributeValue.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " A Value must be associated with the Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If

        ' If both fields still equal the selected list entries, nothing was changed, so the save
        ' is refused as an existing record. The Attribute side is trimmed, but the ValuesList text
        ' is compared as it stands.
        If Trim(AttributeValue.Text) = ValuesList.SelectedItem.Text And Trim(Attribute.Text) = Trim(AttributesList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Record Already Exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If

        If Trim(Attribute.Text).Length <> 0 Then
            ' Each Criteria slot holds one column assignment for the update. Quotes are doubled,
            ' so a value like it's becomes it''s inside the literal.
            Criteria(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If
        If Trim(AttributeValue.Text).Length <> 0 Then
            Criteria(1) = "AttributeValue = '" & Replace(Trim(AttributeValue.Text), "'", "''") & "'"
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please Select an Attribute Value to Modify.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If
        Criteria(2) = "EAModule = 'Asset'"
        ' RecordlockAssetID is concatenated without quotes, so it must hold a numeric asset ID.
        ' Session keys ignore case, so this reads the same entry as RecordLockAssetID.
        Criteria(3) = "EAModuleID = " & Session("RecordlockAssetID")

        If Trim(Date.Now).Length <> 0 And IsDate(Date.Now) Then  'If the content of string expression is recognized as a date, this function returns True; otherwise, it returns False. If the expression refers to a variable, the variable is recognized as a date only if it has been previously defined as a date.
            tempDate = ""
            Dim dtNow As Date = Date.Now
            ' Parts are not zero-padded, so a time of five minutes and three seconds past nine is
            ' written as 9:5:3 after the date.
            tempDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Criteria(4) = "LastModifiedDate = '" & Trim(tempDate) & "'"
        Else
            Criteria(4) = "LastModifiedDate = NULL"
        End If

        ' With an empty LoginID, slot 5 stays Nothing, as do slots 6 to 255.
        If Trim(Session("LoginID")).Length <> 0 Then
            Criteria(5) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        Dim SearchField As String = "AttributeID = " & Trim(DBID.Text)
        ' Converting DBID.Text to Long raises an error when it is empty or not numeric. With
        ' tracing off, that error jumps to ErrorHandler before EAUpdate runs.
        Dim SearchValue As Long = DBID.Text
        EasyAccess = CreateObject("EasyAccess.biz") 'NOTRANS
        DBIDValue = EasyAccess.EAUpdate(SearchValue, "Attribute", SearchField, Session("LoginID"), Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccess = Nothing
        DBID.Text = DBIDValue

        ' The list is refilled with the locked asset's distinct attribute names, sorted ascending,
        ' after a " " placeholder that trims to empty. Each name is both text and value because
        ' AttributesList_SelectedIndexChanged looks up predefined values by the item value.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        EasyAccess = CreateObject("EasyAccess.biz") 'NOTRANS
        AttributeOBJ = EasyAccess.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Asset' AND EAModuleID = " & Session("RecordLockAssetID") & " ORDER BY Attribute ASC", False, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If AttributeOBJ.EOF = False Then
            AttributeOBJ.MoveFirst()

            Do While AttributeOBJ.EOF = False
                AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(AttributeOBJ.Fields("Attribute").Value, AttributeOBJ.Fields("Attribute").Value))
                AttributeOBJ.MoveNext()
            Loop
        End If
        AttributeOBJ.Close()

        EasyAccess = Nothing

        ' The single empty entry keeps Items(0) available for Clear_Info and RestoreDirtyData.
        ValuesList.Items.Clear()
        ValuesList.Items.Add("")
        Attribute.Text = ""
        AttributeValue.Text = ""

        DBID.Text = ""

        ' BindData uses this stashed filter once and then replaces it with its own default, so it
        ' must be set before the call.
        Session.Remove("AttributeSearchCriteria")
        If Not IsNothing(Session("RecordlockAssetID")) Then
            Session.Add("AttributeSearchCriteria", "EAModule = 'Asset' AND EAModuleID = " & Session("RecordlockAssetID"))
        Else
            Session.Add("AttributeSearchCriteria", "EAModule = 'Asset'")
        End If
        BindData()

ErrorHandler: Exit Sub
    End Sub
    ''' <summary>
    ''' Copies the page's entries into session before a tab redirect so RestoreDirtyData can put
    ''' them back later. Blank fields are skipped, so they leave any earlier stored value in place.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' AssetID is set from the locked asset so the other asset pages see the same asset.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            Session.Remove("AssetID")
            Session.Add("AssetID", Session("RecordLockAssetID"))
        End If

        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("AssetAttributes_DBID")
            Session.Add("AssetAttributes_DBID", DBID.Text)
        End If

        ' Text and value are stored as a pair, and RestoreDirtyData restores them only when both
        ' keys exist.
        If Trim(AttributesList.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetAttributes_AttributesList_Text")
            Session.Add("AssetAttributes_AttributesList_Text", AttributesList.SelectedItem.Text)
            Session.Remove("AssetAttributes_AttributesList_Value")
            Session.Add("AssetAttributes_AttributesList_Value", AttributesList.SelectedItem.Value)
        End If

        If Trim(ValuesList.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetAttributes_ValuesList_Text")
            Session.Add("AssetAttributes_ValuesList_Text", ValuesList.SelectedItem.Text)
            Session.Remove("AssetAttributes_ValuesList_Value")
            Session.Add("AssetAttributes_ValuesList_Value", ValuesList.SelectedItem.Value)
        End If

        If Trim(Attribute.Text).Length <> 0 Then
            Session.Remove("AssetAttributes_Attribute")
            Session.Add("AssetAttributes_Attribute", Attribute.Text)
        End If

        If Trim(AttributeValue.Text).Length <> 0 Then
            Session.Remove("AssetAttributes_AttributeValue")
            Session.Add("AssetAttributes_AttributeValue", AttributeValue.Text)
        End If

ErrorHandler: Exit Sub

    End Sub
    ''' <summary>
    ''' Writes saved values back into the page. List values overwrite Items(0) of each list rather
    ''' than selecting an existing entry, so each list must hold at least one item.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not IsNothing(Session("AssetAttributes_DBID")) Then
            DBID.Text = Session("AssetAttributes_DBID")
        End If

        If Not IsNothing(Session("AssetAttributes_AttributesList_Text")) And Not IsNothing(Session("AssetAttributes_AttributesList_Value")) Then
            AttributesList.Items(0).Text = Session("AssetAttributes_AttributesList_Text")
            AttributesList.Items(0).Value = Session("AssetAttributes_AttributesList_Value")
        End If

        If Not IsNothing(Session("AssetAttributes_ValuesList_Text")) And Not IsNothing(Session("AssetAttributes_ValuesList_Value")) Then
            ValuesList.Items(0).Text = Session("AssetAttributes_ValuesList_Text")
            ValuesList.Items(0).Value = Session("AssetAttributes_ValuesList_Value")
        End If

        If Not IsNothing(Session("AssetAttributes_Attribute")) Then
            Attribute.Text = Session("AssetAttributes_Attribute")
        End If

        If Not IsNothing(Session("AssetAttributes_AttributeValue")) Then
            AttributeValue.Text = Session("AssetAttributes_AttributeValue")
        End If

ErrorHandler: Exit Sub

    End Sub
    ''' <summary>
    ''' Removes every key SaveDirtyData writes, plus the attribute ID, lock and highlight keys.
    ''' RecordLockAssetID is not removed here, so the asset stays locked.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("AssetID")
        Session.Remove("AssetAttributes_AttributeID")
        Session.Remove("AssetAttributes_DBID")
        Session.Remove("AssetAttributes_AttributesList_Text")
        Session.Remove("AssetAttributes_AttributesList_Value")
        Session.Remove("AssetAttributes_ValuesList_Value")
        Session.Remove("AssetAttributes_ValuesList_Text")
        Session.Remove("AssetAttributes_Attribute")
        Session.Remove("AssetAttributes_AttributeValue")
        Session.Remove("RecordlockAssetAttributeID")
        Session.Remove("HighlightedAssetAttributeID")
ErrorHandler: Exit Sub
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: after its checks, it only turns Delete into a confirmation
    ''' prompt and enables Yes and No. Yes_Click performs the delete and No_Click cancels it.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If IsNothing(DBID.Text) = True Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attribute to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If

        ' CheckPermissions receives the login ID with quotes doubled, as in SetLoginView.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" You do not have Delete permission in the Asset Application. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>" 'NOTRANS
            Exit Sub
        End If
        DeleteAttribute.Text = Application(Session("Language") & " Are you Sure?") 'NOTRANS
        DeleteAttribute.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

ErrorHandler: Exit Sub
    End Sub
    ''' <summary>
    ''' Deletes the row named in DBID, rebuilds the attribute list the same way
    ''' ModifyAttribute_Click does, clears saved and displayed entries, and rebinds the grid.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Result As String
        Dim Criteria As String
        Dim EasyAccess As Object
        Dim AttributeOBJ As New Recordset

        ' Val reads only a leading number, so "12abc" gives 12 and an empty DBID gives 0, which
        ' keeps the criteria numeric.
        Criteria = "AttributeID = " & CLng(Val(DBID.Text))

        EasyAccess = CreateObject("EasyAccess.biz") 'NOTRANS
        Result = EasyAccess.EADelete("Attribute", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccess = Nothing

        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        EasyAccess = CreateObject("EasyAccess.biz") 'NOTRANS
        AttributeOBJ = EasyAccess.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Asset' AND EAModuleID = " & Session("RecordlockAssetID") & " ORDER BY Attribute ASC", False, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If AttributeOBJ.EOF = False Then
            AttributeOBJ.MoveFirst()

            Do While AttributeOBJ.EOF = False
                AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(AttributeOBJ.Fields("Attribute").Value, AttributeOBJ.Fields("Attribute").Value))
                AttributeOBJ.MoveNext()
            Loop
        End If
        AttributeOBJ.Close()

        EasyAccess = Nothing
        ' Saved data is cleared first so that RestoreDirtyData finds nothing for the deleted row
        ' when Clear_Info's redirect reloads the page.
        ClearDirtyData()
        Clear_Info()

        BindData()
        SaveAttribute.Text = Application(Session("Language") & " Save") 'NOTRANS
        Session.Remove("HighlightedAssetAttributeID")
        DeleteAttribute.Text = Application(Session("Language") & " Delete") 'NOTRANS
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

ErrorHandler: Exit Sub
    End Sub

    ''' <summary>
    ''' Builds a filter from the two entry fields and hands it to BindData through session.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim Criteria As String = ""
        Dim CriteriaJoin As String = " And "
        ' Each non-blank field adds a contains match. For example, Attribute "col" and value "red"
        ' with asset 7 give "EAModule = 'Asset' AND EAModuleID = 7 And Attribute LIKE '%col%' And
        ' AttributeValue LIKE '%red%'".
        If Trim(Attribute.Text).Length <> 0 Then
            If Criteria = "" Then
                Criteria = "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & CriteriaJoin & "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(AttributeValue.Text).Length <> 0 Then
            If Criteria = "" Then
                Criteria = "AttributeValue LIKE '%" & Replace(Trim(AttributeValue.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & CriteriaJoin & "AttributeValue LIKE '%" & Replace(Trim(AttributeValue.Text), "'", "''") & "%'"
            End If
        End If
        ' With both fields blank, the filter keeps only the asset condition and lists all of that
        ' asset's attributes.
        If Criteria = "" Then
            Criteria = "EAModule = 'Asset' AND EAModuleID = " & Session("RecordlockAssetID")
        Else
            Criteria = "EAModule = 'Asset' AND EAModuleID = " & Session("RecordlockAssetID") & CriteriaJoin & Criteria
        End If

        Session.Remove("AttributeSearchCriteria")
        Session.Add("AttributeSearchCriteria", Criteria)

        BindData()

ErrorHandler: Exit Sub
    End Sub

End Class
