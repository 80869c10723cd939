' Supplies part of the Department page: English tooltips for its input fields, labels and buttons,
' plus two click handlers. The clear handler hands off to ClearDepartment. The contact handler
' writes pending edits through SaveDirtyData before moving to the contact page. Two session values
' steer the behaviour: Language decides whether tooltips are applied, and Tracing decides whether
' errors are swallowed.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Drawing.Color
Imports Microsoft.Reporting.WebForms
Partial Public Class Department
    Inherits System.Web.UI.Page


    Private Sub LoadToolTips()
        ' Tooltips are set only when the session language equals English; any other value, or no
        ' value, leaves every tooltip as the markup defined it.
        If Session("Language") = "English" Then
            Me.Name.ToolTip = "Please enter the Department Name"
            Me.Address.ToolTip = "Please enter the Department Address"
            Me.City.ToolTip = "Please enter the Department City"
            Me.Phone.ToolTip = "Please enter the Department Phone"
            Me.Status.ToolTip = "Please enter the Department Status"
            Me.State.ToolTip = "Please enter the Department State or Province"
            Me.Fax.ToolTip = "Please enter the Department Fax"
            Me.Category.ToolTip = "Please enter the Department Category "
            Me.Country.ToolTip = "Please enter the Department Country"
            Me.Website.ToolTip = "Please enter the Department Web Site"
            Me.Connectivity.ToolTip = "Please enter the Department Connectivity"
            Me.Zip.ToolTip = "Please enter the Department Zip or Postal code"
            Me.Vendor.ToolTip = "Please enter the Department Vendor"
            Me.SLA.ToolTip = "Please enter the Department Service Level Agreement"
            Me.Comment.ToolTip = "Please enter a comment about the Department"
            Me.ClearCompanyInfo.ToolTip = "Click here to clear out the Department Information"
            Me.SaveDepartment.ToolTip = "Click here to Save the Department"
            Me.SearchCompany.ToolTip = "Click here to Search for Companies"
            Me.DeleteDepartment.ToolTip = "Click here to Delete the Department"
            Me.DBID.ToolTip = "Unique database identifier "
            Me.DBIDLabel.ToolTip = "Unique database identifier "

            ' Each label repeats the text of the control it sits beside, so hovering either one
            ' shows the same hint; Label3 carries the phone text.
            Me.AddressLabel.ToolTip = "Please enter the Department Address"
            Me.CityLabel.ToolTip = "Please enter the Department City"
            Me.StateProvLabel.ToolTip = "Please enter the Department State or Province"
            Me.CountryLabel.ToolTip = "Please enter the Department Country"
            Me.ZipLabel.ToolTip = "Please enter the Department Zip or Postal code"
            Me.NotesLabel.ToolTip = "Please enter notes about the Department"
            Me.Label3.ToolTip = "Please enter the Department Phone"
            Me.FaxLabel.ToolTip = "Please enter the Department Fax"
            Me.WebsiteLabel.ToolTip = "Please enter the Department Web Site"
            Me.VendorLabel.ToolTip = "Please enter the Department Vendor"
            Me.StatusLabel.ToolTip = "Please enter the Department Status"
            Me.CategoryLabel.ToolTip = "Please enter the Department Category"
            Me.ConnectivityLabel.ToolTip = "Please enter the Department Connectivity"
            Me.SLALabel.ToolTip = "Please enter the Department Service Level Agreement"
            Me.StartDate.ToolTip = "Please enter the Department Start Date"
            Me.EndDate.ToolTip = "Please enter the Department End Date"

            Me.ExpiryDate.ToolTip = "Please enter the Department Expiry Date"
            Me.RenewalDate.ToolTip = "Please enter the Department Renewal Date"

       End If
    End Sub


#Region "Code to Handle to Save, Perform and Load"

    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Saving must come first, because Response.Redirect ends the current request, so any edits
        ' still pending would otherwise be lost.
        SaveDirtyData()

        Response.Redirect("Contact.aspx")


    End Sub


#End Region

#Region "Department Button Clicked"

    Private Sub ClearCompanyInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearCompanyInfo.Click
        ' Errors are trapped only when Tracing holds the string False; with any other value an
        ' exception from ClearDepartment propagates to the page.
        If (Session("Tracing") = "False") Then
            On Error GoTo TrapError
        End If

        ClearDepartment()

' The normal path also falls through to this label, so both a successful clear and a trapped error
' simply leave the handler.
TrapError:
        Exit Sub
    End Sub

#End Region

End Class
