' Preserves a software record's unsaved form entries between requests by copying them into session
' state, and lets that saved state be discarded through a business-layer call. SaveDirtyData reads
' each text box and drop-down on the page and writes any non-blank entry under a session key
' beginning with "Software". ClearDirtyData hands the clearing to bizClass instead of touching the
' session itself. Both methods follow the same error rule: when the session's Tracing flag is the
' string "False", any runtime error jumps straight to the end of the method.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Mail
Imports System.Web.UI.Page

Imports System.Web.UI.WebControls


Partial Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only fields whose trimmed text is non-empty are saved, so a blank field keeps whatever an
    ''' earlier call stored under its key; for example, if SerialNumber was saved as "A1" and is now
    ''' blank, SoftwareSerialNumber still holds "A1".
    ''' </summary>
    Private Sub SaveDirtyData()
        ' With tracing off, an error anywhere, such as reading SelectedItem on a drop-down with
        ' nothing selected, skips every later field and the method returns quietly; with any other
        ' Tracing value the error reaches the caller.
        If Session("Tracing") = "False" Then On Error GoTo BizError

        ' When a record lock ID is present it overwrites SoftwareID, so the saved entries are
        ' associated with the locked record's ID.
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            Session.Remove("SoftwareID")
            Session.Add("SoftwareID", Session("RecordLockSoftwareID"))

        End If

        ' The test is on the item's text, so an item whose text is blank is not saved even if it
        ' has a value; when saved, text and value go under separate keys.
        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            ' Each key is removed before it is added, so the key ends up holding only the current
            ' entry.
            Session.Remove("SoftwareAssignedTo_Text")
            Session.Add("SoftwareAssignedTo_Text", AssignedTo.SelectedItem.Text)

            Session.Remove("SoftwareAssignedTo_Value")
            Session.Add("SoftwareAssignedTo_Value", AssignedTo.SelectedItem.Value)

        End If
        If Trim(SoftwareName.Text).Length <> 0 Then
            Session.Remove("SoftwareSoftwareName")
            Session.Add("SoftwareSoftwareName", SoftwareName.Text)
        End If
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareStatusText")
            Session.Add("SoftwareStatusText", Status.SelectedItem.Text)

            Session.Remove("SoftwareStatusValue")
            Session.Add("SoftwareStatusValue", Status.SelectedItem.Value)
        End If
        If Trim(StatusReason.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareStatusReasonText")
            Session.Add("SoftwareStatusReasonText", StatusReason.SelectedItem.Text)

            Session.Remove("SoftwareStatusReasonValue")
            Session.Add("SoftwareStatusReasonValue", StatusReason.SelectedItem.Value)
        End If
        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwarePriorityText")
            Session.Add("SoftwarePriorityText", Priority.SelectedItem.Text)

            Session.Remove("SoftwarePriorityValue")
            Session.Add("SoftwarePriorityValue", Priority.SelectedItem.Value)
        End If
        If Trim(TagNumber.Text).Length <> 0 Then
            Session.Remove("SoftwareTagNumber")
            Session.Add("SoftwareTagNumber", TagNumber.Text)
        End If
        If Trim(ModelNumber.Text).Length <> 0 Then
            Session.Remove("SoftwareModelNumber")
            Session.Add("SoftwareModelNumber", ModelNumber.Text)
        End If
        If Trim(SerialNumber.Text).Length <> 0 Then
            Session.Remove("SoftwareSerialNumber")
            Session.Add("SoftwareSerialNumber", SerialNumber.Text)
        End If
        If Trim(PartNumber.Text).Length <> 0 Then
            Session.Remove("SoftwarePartNumber")
            Session.Add("SoftwarePartNumber", PartNumber.Text)
        End If
        If Trim(LastModifiedDate.Text).Length <> 0 Then
            Session.Remove("SoftwareLastModifiedDate")
            Session.Add("SoftwareLastModifiedDate", LastModifiedDate.Text)
        End If
        If Trim(SubmitDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSubmitDate")
            Session.Add("SoftwareSubmitDate", SubmitDate.Text)
        End If
        If Trim(Submitter.Text).Length <> 0 Then
            Session.Remove("SoftwareSubmitter")
            Session.Add("SoftwareSubmitter", Submitter.Text)
        End If
        If Trim(LastModifiedBy.Text).Length <> 0 Then
            Session.Remove("SoftwareLastModifiedBy")
            Session.Add("SoftwareLastModifiedBy", LastModifiedBy.Text)
        End If
        If Trim(AuditDate.Text).Length <> 0 Then
            Session.Remove("SoftwareAuditDate")
            Session.Add("SoftwareAuditDate", AuditDate.Text)
        End If
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("SoftwareDBID")
            Session.Add("SoftwareDBID", DBID.Text)
        End If

        'Location level
        If Trim(Me.Company.SelectedItem.Text).Length <> 0 Then
            ' Location fields store only the selected text, not the item value, unlike the status,
            ' reason and priority lists above.
            Session.Remove("SoftwareCompany")
            Session.Add("SoftwareCompany", Me.Company.SelectedItem.Text)
        End If
        If Trim(Me.BusinessUnit.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareBusinessUnit")
            Session.Add("SoftwareBusinessUnit", Me.BusinessUnit.SelectedItem.Text)
        End If
        If Trim(SoftwareSite.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSite")
            Session.Add("SoftwareSite", SoftwareSite.SelectedItem.Text)
        End If
        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareOrganization")
            Session.Add("SoftwareOrganization", Organization.SelectedItem.Text)
        End If
        If Trim(Me.Department.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareDepartment")
            Session.Add("SoftwareDepartment", Me.Department.SelectedItem.Text)
        End If

        'CATEGORY LEVEL
        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            ' Category tiers likewise keep text only, with one key for each of Tier1 through
            ' Tier4.
            Session.Remove("SoftwareTier1Text")
            Session.Add("SoftwareTier1Text", Tier1.SelectedItem.Text)
        End If
        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareTier2Text")
            Session.Add("SoftwareTier2Text", Tier2.SelectedItem.Text)
        End If
        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareTier3Text")
            Session.Add("SoftwareTier3Text", Tier3.SelectedItem.Text)
        End If
        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareTier4Text")
            Session.Add("SoftwareTier4Text", Tier4.SelectedItem.Text)
        End If
' Both the normal finish and a trapped failure end here, so the caller cannot tell whether every
' field was saved.
BizError:
    End Sub

    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo BizError

        ' This page does not remove its own Software session keys; clearing them is left entirely
        ' to the bizClass call.
        Dim MyBizClass As New bizClass
        MyBizClass.ClearSoftwareDirtyData()
        ' With tracing off, an error raised by the clear call jumps past this line straight to
        ' BizError.
        MyBizClass = Nothing
BizError:
    End Sub


End Class
