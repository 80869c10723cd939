Partial Public Class Contact
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each field is filled in by ASP.NET from the control in the markup whose ID matches the field
    ''' name exactly. Renaming a field without its markup ID, or the other way round, leaves the
    ''' field Nothing at run time. Dropping WithEvents stops any Handles clause naming that field
    ''' from compiling.
    ''' </summary>
    Protected WithEvents ContactID As System.Web.UI.WebControls.TextBox
    Protected WithEvents FirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents City As System.Web.UI.WebControls.TextBox
    Protected WithEvents State As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Country As System.Web.UI.WebControls.TextBox
    Protected WithEvents ZIP As System.Web.UI.WebControls.TextBox
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Fax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Email As System.Web.UI.WebControls.TextBox
    Protected WithEvents Pager As System.Web.UI.WebControls.TextBox
    Protected WithEvents Workstation As System.Web.UI.WebControls.TextBox
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents Role As System.Web.UI.WebControls.TextBox
    Protected Title As System.Web.UI.WebControls.TextBox
    Protected WithEvents DefaultLanguage As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SaveContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents ClearContactButton As System.Web.UI.WebControls.Button
    Protected WithEvents Notes As System.Web.UI.WebControls.TextBox
    Protected WithEvents Noteslabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ContactIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveAttribute As System.Web.UI.WebControls.Button
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The posted file only arrives if the form's enctype is multipart/form-data. Otherwise
    ''' PostedFile is Nothing even when the user picked a file.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    ''' <summary>
    ''' These date boxes hold plain text. Anything typed into them must be parsed before use, and
    ''' empty input is possible.
    ''' </summary>
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents EndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents RenewalDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ExpiryDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteJournalEntryYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntry As System.Web.UI.WebControls.Button
    Protected WithEvents SaveJournal As System.Web.UI.WebControls.Button
    Protected WithEvents JournalEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents DeleteJournalEntryNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowProjects As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowJournalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAudit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttachments As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAssets As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttributes As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AttachmentComments As System.Web.UI.WebControls.TextBox
    Protected WithEvents AttachmentComment As System.Web.UI.WebControls.Label
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAssociations As System.Web.UI.WebControls.LinkButton
    Protected WithEvents OrLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents JournalEntriesButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttributesButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ClearAttribute As System.Web.UI.WebControls.Button
    Protected WithEvents ContactConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Being a Literal, this writes its text into the page with no wrapping element.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents ContactInfoViaLDAP As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' ASP.NET builds the page through a class derived from this one. That derived class calls this
    ''' public parameterless constructor, so it must stay public and take no arguments.
    ''' DebuggerNonUserCode makes the debugger step over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
    End Sub
End Class
