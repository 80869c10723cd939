' Sets hover tooltips on the business unit page's input controls, their labels and its action
' buttons, and wires the clear button to the page's clearing routine. Both routines share one
' error pattern: when the session's Tracing value is "False", any runtime error jumps to a label
' at the end of the Sub, so the routine stops quietly instead of raising the error. With Option
' Strict Off, the Object values read from Session can be compared directly with strings.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page


#Region "Tooltips"

    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then
            ' With tracing off, a failure on any assignment skips all later ones and leaves those
            ' controls without tooltips. With any other Tracing value, the error reaches the
            ' caller.
            On Error GoTo TryAgain
        End If
        ' Only the exact value "English" sets tooltips. Any other language value, or none, leaves
        ' every tooltip unchanged.
        If Session("Language") = "English" Then
            Name.ToolTip = "Please enter the Business Unit Name"
            Address.ToolTip = "Please enter the Business Unit Address"
            City.ToolTip = "Please enter the Business Unit City"
            Phone.ToolTip = "Please enter the Business Unit Phone"
            Status.ToolTip = "Please enter the Business Unit Status"
            State.ToolTip = "Please enter the Business Unit State or Province"
            Fax.ToolTip = "Please enter the Business Unit Fax"
            Category.ToolTip = "Please enter the Business Unit Category "
            Country.ToolTip = "Please enter the Business Unit Country"
            Website.ToolTip = "Please enter the Business Unit Web Site"
            Connectivity.ToolTip = "Please enter the Business Unit Connectivity"
            Zip.ToolTip = "Please enter the Business Unit Zip or Postal code"
            Vendor.ToolTip = "Please enter the Business Unit Vendor"
            SLA.ToolTip = "Please enter the Business Unit Service Level Agreement"
            Comment.ToolTip = "Please enter a comment about the Business Unit"
            ClearBusinessUnitInfo.ToolTip = "Click here to clear out the Business Unit Information"
            SaveBusinessUnit.ToolTip = "Click here to Save the Business Unit"
            SearchBusinessUnit.ToolTip = "Click here to Search for Business Units"
            DeleteBusinessUnit.ToolTip = "Click here to Delete the Business Unit"
            ' The identifier field and its label share the same text.
            DBID.ToolTip = "Unique database identifier "
            DBIDLabel.ToolTip = "Unique database identifier "
            NameLabel.ToolTip = "Please enter the Business Unit name"
            AddressLabel.ToolTip = "Please enter the Business Unit Address"
            CityLabel.ToolTip = "Please enter the Business Unit City"
            StateProvLabel.ToolTip = "Please enter the Business Unit State or Province"
            CountryLabel.ToolTip = "Please enter the Business Unit Country"
            ZipLabel.ToolTip = "Please enter the Business Unit Zip or Postal code"
            NotesLabel.ToolTip = "Please enter notes about the Business Unit"
            ' Label3 is the caption paired with the Phone field, so it repeats that field's
            ' tooltip.
            Label3.ToolTip = "Please enter the Business Unit Phone"
            FaxLabel.ToolTip = "Please enter the Business Unit Fax"
            WebsiteLabel.ToolTip = "Please enter the Business Unit Web Site"
            VendorLabel.ToolTip = "Please enter the Business Unit Vendor"
            StatusLabel.ToolTip = "Please enter the Business Unit Status"
            CategoryLabel.ToolTip = "Please enter the Business Unit Category"
            ConnectivityLabel.ToolTip = "Please enter the Business Unit Connectivity"
            SLALabel.ToolTip = "Please enter the Business Unit Service Level Agreement"
            StartDate.ToolTip = "Please enter the Business Unit Start Date"
            EndDate.ToolTip = "Please enter the Business Unit End Date"
            ExpiryDate.ToolTip = "Please enter the Business Unit Expiry Date"
            RenewalDate.ToolTip = "Please enter the Business Unit Renewal Date"
        End If
' The label sits at the very end, so a trapped error simply ends the Sub.
TryAgain:

    End Sub

#End Region

    ''' <summary>
    ''' Runs when the clear button is clicked and hands the work to ClearBusinessUnit.
    ''' </summary>
    Private Sub ClearBusinessUnitInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBusinessUnitInfo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo TryAgain
        End If
        ' With tracing off, an error raised inside ClearBusinessUnit that it does not trap itself
        ' also lands on TryAgain here and is swallowed.
        ClearBusinessUnit()
TryAgain:

    End Sub


End Class
