' Copies the Problem page's current form values into session state, writing one entry per field
' under a key made of "Problem" plus the field name. Text entries store the control's Text, and
' list entries store the display text of the selected item rather than its value. The two
' reproduce checkboxes store Booleans. The only state involved is the Session collection, and
' whether an error stops the method silently or reaches the caller depends on the session's
' "Tracing" entry.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Partial Public Class Problem
    Inherits System.Web.UI.Page

#Region "Save Page Data to the session variables"

    ''' <summary>
    ''' For each field, Remove followed by Add leaves one entry under the key that holds the newly
    ''' read value. A list with nothing selected leaves any earlier entry for that key untouched, so
    ''' a stale selection from a previous save can remain.
    ''' </summary>
    Public Sub SaveDirtyData()
        ' Only when Tracing holds "False" does a runtime error jump to L0, which skips the
        ' remaining fields while keeping those already written. Any other value, including a
        ' missing entry, which compares as an empty string, sets no handler, so an exception
        ' reaches the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' SelectedItem is Nothing when the list has no selection, for example when it has no
        ' items. The saved value is the item's visible Text, so code that reads it back gets the
        ' label shown to the user and not the list's Value.
        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("ProblemContactID")
            Session.Add("ProblemContactID", ContactID.SelectedItem.Text)
        End If
        ' A text field is saved whenever its Text is not Nothing, so a cleared field writes an
        ' empty string over a previously saved value instead of keeping it.
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("ProblemFirstName")
            Session.Add("ProblemFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("ProblemLastName")
            Session.Add("ProblemLastName", LastName.Text)
        End If
        If Not IsNothing(Phone.Text) Then
            Session.Remove("ProblemPhone")
            Session.Add("ProblemPhone", Phone.Text)
        End If
        If Not IsNothing(EMail.Text) Then
            Session.Remove("ProblemEMail")
            Session.Add("ProblemEMail", EMail.Text)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("ProblemAddress")
            Session.Add("ProblemAddress", Address.Text)
        End If
        If Not IsNothing(City.Text) Then
            Session.Remove("ProblemCity")
            Session.Add("ProblemCity", City.Text)
        End If
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("ProblemState")
            Session.Add("ProblemState", State.SelectedItem.Text)
        End If
        If Not IsNothing(Zip.Text) Then
            Session.Remove("ProblemZip")
            Session.Add("ProblemZip", Zip.Text)
        End If
        If Not IsNothing(Summary.Text) Then
            Session.Remove("ProblemSummary")
            Session.Add("ProblemSummary", Summary.Text)
        End If
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("ProblemPriority")
            Session.Add("ProblemPriority", Priority.SelectedItem.Text)
        End If
        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("ProblemImpact")
            Session.Add("ProblemImpact", Impact.SelectedItem.Text)
        End If
        If Not IsNothing(Urgency.SelectedItem) Then
            Session.Remove("ProblemUrgency")
            Session.Add("ProblemUrgency", Urgency.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ProblemStatus")
            Session.Add("ProblemStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(StatusReason.SelectedItem) Then
            Session.Remove("ProblemStatusReason")
            Session.Add("ProblemStatusReason", StatusReason.SelectedItem.Text)
        End If
        ' The asset selection is saved here as ProblemAsset and again further down as
        ' ProblemAssets, so both keys end up holding the same text.
        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            Session.Remove("ProblemAsset")
            Session.Add("ProblemAsset", AssetDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("ProblemSLA")
            Session.Add("ProblemSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("ProblemCompany")
            Session.Add("ProblemCompany", CompanyDropDownList.SelectedItem.Text)
        End If
        ' Fields are written in a fixed order. Under the Tracing "False" handler, an error on one
        ' control leaves every later key, down to the reproduce flags, with its previous value.
        If Not IsNothing(Me.BusinessUnit.SelectedItem) Then
            Session.Remove("ProblemBusinessUnit")
            Session.Add("ProblemBusinessUnit", Me.BusinessUnit.SelectedItem.Text)
        End If
        If Not IsNothing(SiteDropDown.SelectedItem) Then
            Session.Remove("ProblemSite")
            Session.Add("ProblemSite", SiteDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("ProblemOrganization")
            Session.Add("ProblemOrganization", Organization.SelectedItem.Text)
        End If
        If Not IsNothing(Me.Department.SelectedItem) Then
            Session.Remove("ProblemDepartment")
            Session.Add("ProblemDepartment", Me.Department.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("ProblemProduct")
            Session.Add("ProblemProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("ProblemVersion")
            Session.Add("ProblemVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("ProblemPlatform")
            Session.Add("ProblemPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("ProblemDatabase")
            Session.Add("ProblemDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("ProblemAssignedToGroup")
            Session.Add("ProblemAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        ' This second write of the asset list uses the plural key ProblemAssets and the same
        ' SelectedItem.Text as the ProblemAsset entry above.
        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            Session.Remove("ProblemAssets")
            Session.Add("ProblemAssets", AssetDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("ProblemAssignedTo")
            Session.Add("ProblemAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        ' Keys are always "Problem" prepended to the control name, which gives doubled names such
        ' as ProblemProblemManager and ProblemProblemID.
        If Not IsNothing(ProblemManager.SelectedItem) Then
            Session.Remove("ProblemProblemManager")
            Session.Add("ProblemProblemManager", ProblemManager.SelectedItem.Text)
        End If
        If Not IsNothing(ProblemDriver.SelectedItem) Then
            Session.Remove("ProblemProblemDriver")
            Session.Add("ProblemProblemDriver", ProblemDriver.SelectedItem.Text)
        End If
        ' The entry added here is named ProblemVendorSLA. with a trailing period, and any code
        ' that reads the vendor SLA back must use that exact key.
        If Not IsNothing(VendorSLA.SelectedItem) Then
            Session.Remove("ProblemVendorSLA.r")
            Session.Add("ProblemVendorSLA.", VendorSLA.SelectedItem.Text)
        End If
        ' Sequence and the date fields below are stored as raw strings with no parsing. A date
        ' therefore keeps whatever format the box displays, and text that is not a valid date is
        ' saved unchanged.
        If Not IsNothing(Sequence.Text) Then
            Session.Remove("ProblemSequence")
            Session.Add("ProblemSequence", Sequence.Text)
        End If
        If Not IsNothing(TargetResolutionDate.Text) Then
            Session.Remove("ProblemTargetResolutionDate")
            Session.Add("ProblemTargetResolutionDate", TargetResolutionDate.Text)
        End If
        If Not IsNothing(VendorName.Text) Then
            Session.Remove("ProblemVendorName")
            Session.Add("ProblemVendorName", VendorName.Text)
        End If
        If Not IsNothing(Ticket.Text) Then
            Session.Remove("ProblemTicket")
            Session.Add("ProblemTicket", Ticket.Text)
        End If
        If Not IsNothing(VendorContact.Text) Then
            Session.Remove("ProblemVendorContact")
            Session.Add("ProblemVendorContact", VendorContact.Text)
        End If
        If Not IsNothing(VendorPhone.Text) Then
            Session.Remove("ProblemVendorPhone")
            Session.Add("ProblemVendorPhone", VendorPhone.Text)
        End If
        If Not IsNothing(VendorEmail.Text) Then
            Session.Remove("ProblemVendorEmail")
            Session.Add("ProblemVendorEmail", VendorEmail.Text)
        End If
        If Not IsNothing(AssignedDate.Text) Then
            Session.Remove("ProblemAssignedDate")
            Session.Add("ProblemAssignedDate", AssignedDate.Text)
        End If
        ' The problem's identifier is saved as text like the other fields. An empty ProblemID box
        ' writes an empty string under ProblemProblemID.
        If Not IsNothing(ProblemID.Text) Then
            Session.Remove("ProblemProblemID")
            Session.Add("ProblemProblemID", ProblemID.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("ProblemSubmitter")
            Session.Add("ProblemSubmitter", Submitter.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("ProblemLastModifiedBy")
            Session.Add("ProblemLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("ProblemLastModifiedDate")
            Session.Add("ProblemLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("ProblemCreateDate")
            Session.Add("ProblemCreateDate", CreateDate.Text)
        End If
        ' Each reproduce box is written as True when checked and as False when unchecked, so
        ' a True saved earlier does not remain after the user clears the box.
        If YesReproduce.Checked Then
            ' The two boxes are saved independently. Nothing here prevents both from being True or
            ' both False at the same time.
            Session.Remove("ProblemYesReproduce")
            Session.Add("ProblemYesReproduce", True)
        Else
            Session.Remove("ProblemYesReproduce")
            Session.Add("ProblemYesReproduce", False)
        End If
        If NoReproduce.Checked Then
            Session.Remove("ProblemNoReproduce")
            Session.Add("ProblemNoReproduce", True)
        Else
            Session.Remove("ProblemNoReproduce")
            Session.Add("ProblemNoReproduce", False)
        End If
' L0 is also reached when no error occurs, so the method ends the same way whether it completes
' every field or jumps here from the error handler.
L0:
    End Sub

#End Region

End Class
