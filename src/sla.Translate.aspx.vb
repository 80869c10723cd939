' Localizes every caption on the service level agreement page by replacing each control's text
' with a phrase from application state. Each phrase is keyed by the current session's language
' followed by a space and the English wording. The page, its controls and the lookup table are
' shared, so the method only reads state and assigns text. A key that is absent from application
' state yields Nothing, so that control shows no text instead of its markup default.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class sla
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds each key by concatenation: with Session("Language") set to "French", the first key is
    ''' "French Service Level Agreements". If the session value is Nothing, the key starts with the
    ''' space, for example " Service Level Agreements".
    ''' </summary>
    Private Sub Translate()
        ' The page label and SLAButton use the same key, so one entry in the table supplies the
        ' caption for both.
        Label1.Text = Application.Item(Session("Language") & " Service Level Agreements")
        SLAButton.Text = Application.Item(Session("Language") & " Service Level Agreements")
        Button9.Text = Application.Item(Session("Language") & " SLA Associations")
        Button10.Text = Application.Item(Session("Language") & " SLA Attachments")
        Label14.Text = Application.Item(Session("Language") & " Service Provider")
        Label15.Text = Application.Item(Session("Language") & " Service Receiver")
        EnabledLabel.Text = Application.Item(Session("Language") & " Enabled")
        Label18.Text = Application.Item(Session("Language") & " Duration")
        ' This group of captions (Company, Business Unit, Site, Organization, Department, Contact)
        ' appears twice, on Label3–Label7 and Label13 and again on Label12, Label2, Label11,
        ' Label10, Label8 and Label9. Both groups use identical keys, so a single translation
        ' serves both.
        Label3.Text = Application.Item(Session("Language") & " Company")
        Label13.Text = Application.Item(Session("Language") & " Business Unit")
        Label4.Text = Application.Item(Session("Language") & " Site")
        Label5.Text = Application.Item(Session("Language") & " Organization")
        Label6.Text = Application.Item(Session("Language") & " Department")
        Label7.Text = Application.Item(Session("Language") & " Contact")
        Label12.Text = Application.Item(Session("Language") & " Company")
        Label2.Text = Application.Item(Session("Language") & " Business Unit")
        Label11.Text = Application.Item(Session("Language") & " Site")
        Label10.Text = Application.Item(Session("Language") & " Organization")
        Label8.Text = Application.Item(Session("Language") & " Contact")
        Label9.Text = Application.Item(Session("Language") & " Department")
        Label16.Text = Application.Item(Session("Language") & " Start Date")
        Label17.Text = Application.Item(Session("Language") & " End Date")
        SLAInformationLabel.Text = Application.Item(Session("Language") & " SLA Information")
        NameLabel.Text = Application.Item(Session("Language") & " Name")
        ' The trailing colon is part of the key. "Start Criteria:" therefore needs its own entry,
        ' separate from any entry without the colon.
        StartCriteriaLabel.Text = Application.Item(Session("Language") & " Start Criteria:")
        EndCriteriaLabel.Text = Application.Item(Session("Language") & " End Criteria:")
        MeasurementLabel.Text = Application.Item(Session("Language") & " Measurement:")
        MinutesLabel.Text = Application.Item(Session("Language") & " Minutes")
        ModuleLabel.Text = Application.Item(Session("Language") & " Module:")
        CallDurationLabel.Text = Application.Item(Session("Language") & " Call Duration Calculation Parameters:")
        StartTimeLabel.Text = Application.Item(Session("Language") & " Start Time:")
        EndTimeLabel.Text = Application.Item(Session("Language") & " End Time:")
        ' The seven day captions are keyed by the English day name, so the table needs one entry
        ' per day for each language.
        Monday.Text = Application.Item(Session("Language") & " Monday")
        Tuesday.Text = Application.Item(Session("Language") & " Tuesday")
        Wednesday.Text = Application.Item(Session("Language") & " Wednesday")
        Thursday.Text = Application.Item(Session("Language") & " Thursday")
        Friday.Text = Application.Item(Session("Language") & " Friday")
        Saturday.Text = Application.Item(Session("Language") & " Saturday")
        Sunday.Text = Application.Item(Session("Language") & " Sunday")
        HolidaysLabel.Text = Application.Item(Session("Language") & " Holidays:")
        Holiday.Text = Application.Item(Session("Language") & " Holiday")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description:")
        AddHoliday.Text = Application.Item(Session("Language") & " Add Holiday")
        DeleteHoliday.Text = Application.Item(Session("Language") & " Delete Holiday")
        ' The No and Yes captions are looked up separately; the Save, Clear and Delete captions
        ' fall between them.
        No.Text = Application.Item(Session("Language") & " No")
        SaveSLA.Text = Application.Item(Session("Language") & " Save")
        ClearSLAInfo.Text = Application.Item(Session("Language") & " Clear")
        DeleteSLA.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        ' From here on, the keys cover the navigation and account links.
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SLAConsole.Text = Application.Item(Session("Language") & " Service Level Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ' This line assigns Holiday the same key as the earlier assignment, so the caption it
        ' leaves is the same.
        Holiday.Text = Application.Item(Session("Language") & " Holiday")
    End Sub
End Class
