' Sets English tooltip text on the Site page's input fields, labels and buttons, and handles the
' Contact and clear buttons. Each routine installs an On Error handler only when the session's
' Tracing value is "False". With tracing off, a failure ends the routine quietly, or shows a
' message in Label1 in Contact_Click; with tracing on, the error is raised to the caller.
' Contact_Click saves pending changes through SaveDirtyData before redirecting to Contact.aspx.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlTypes

Imports System.Web
Imports System.Web.Mail

Partial Public Class Site
    Inherits System.Web.UI.Page

#Region " Private Sub LoadToolTips  - "
    ''' <summary>
    ''' Only an English branch exists, so for any other Session("Language") value every tooltip and
    ''' Label1 keep whatever text they already had.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("Language") = "English" Then
            Address.ToolTip = "Please enter the Site Address"
            City.ToolTip = "Please enter the Site City"
            Phone.ToolTip = "Please enter the Site Phone"
            Status.ToolTip = "Please enter the Site Status"
            State.ToolTip = "Please enter the Site State or Province"
            Fax.ToolTip = "Please enter the Site Fax"
            Country.ToolTip = "Please enter the Site Country"
            Zip.ToolTip = "Please enter the Site Zip or Postal code"
            SLA.ToolTip = "Please enter the Site Service Level Agreement"
            Comment.ToolTip = "Please enter a comment about the Site"
            ClearOfficeInfo.ToolTip = "Click here to clear out the Site Information"
            SaveOffice.ToolTip = "Click here to Save the Site"
            SearchOffice.ToolTip = "Click here to Search for Sites"
            DeleteOffice.ToolTip = "Click here to Delete the Site"
            DBID.ToolTip = "Unique database identifier "
            DBIDLabel.ToolTip = "Unique database identifier "
            AddressLabel.ToolTip = "Please enter the Site Address"
            CityLabel.ToolTip = "Please enter the Site City"
            StateProvLabel.ToolTip = "Please enter the Site State or Province"
            CountryLabel.ToolTip = "Please enter the Site Country"
            ZipLabel.ToolTip = "Please enter the Site Zip or Postal code"
            NotesLabel.ToolTip = "Please enter notes about the Site"
            Label3.ToolTip = "Please enter the Site Phone"
            FaxLabel.ToolTip = "Please enter the Site Fax"
            StatusLabel.ToolTip = "Please enter the Site Status"
            SLALabel.ToolTip = "Please enter the Site Service Level Agreement"
            StartDate.ToolTip = "Please enter the Site Start Date"
            EndDate.ToolTip = "Please enter the Site End Date"
            ExpiryDate.ToolTip = "Please enter the Site Expiry Date"
            RenewalDate.ToolTip = "Please enter the Site Renewal Date"
            ' Label1 also acts as the page's status line, and Contact_Click writes its failure
            ' message there.
            Label1.Text = "Site Information"
        End If
        Exit Sub
' Reached only through On Error, and nothing runs here, so an error is dropped and the tooltips
' set before the failing line remain in place.
ErrorHandler:
    End Sub
#End Region
#Region " Private Sub Contact_Click - Event Handler for Contact Button"
    ''' <summary>
    ''' Saving comes first so the site record exists before the Contact page takes over; a failure
    ''' in SaveDirtyData jumps to the handler and skips the redirect.
    ''' </summary>
    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'if the Contact button was clicked user wants to add a contact
        'If they have no Office on file set one up first
        SaveDirtyData()

        'And then pass them on to the Contact page passing control
        Response.Redirect("Contact.aspx")
        Exit Sub
ErrorHandler:
        Label1.Text = "The Site could not be saved. Please try again."
    End Sub
#End Region
#Region " Private Sub ClearOfficeInfo_Click - Event Handler for Cancel "
    ''' <summary>
    ''' Resets the site fields through ClearSite; with tracing off, any error it raises is discarded
    ''' without a message.
    ''' </summary>
    Private Sub ClearOfficeInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearOfficeInfo.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ClearSite()
        Exit Sub
ErrorHandler:
    End Sub
#End Region
End Class
