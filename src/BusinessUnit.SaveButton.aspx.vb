' Handles the Save click on the business unit page. It checks the login and the create or modify
' permission, validates the name and four optional dates, then builds an array of "Column = value"
' SQL fragments from the form controls. An empty DBID box means a new record, saved through an
' object made by CreateObject, whose returned id is written back into DBID. Otherwise the existing
' record is updated, and a changed name is also copied into four related tables. Both paths then
' refresh the session lock key, run notification and SLA checks, rebind and redirect to the page,
' and any message is emitted as a VBScript MsgBox script in ErrorMessage.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Imports System.Web.mail
Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Every exit path except the final redirect leaves a script in ErrorMessage.Text, so the user
    ''' sees why the save stopped. Messages are looked up in Application by the session language
    ''' prefix plus an English key.
    ''' </summary>
    Private Sub SaveBusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBusinessUnit.Click

        ' Error trapping is on unless Session("Tracing") is "False". ErrorLabel shows the error
        ' text in a message box and ends the sub. With trapping off, the error propagates to the
        ' page.
        If Session("Tracing") = "False" Then
            'Do not turn on error
        Else
            On Error GoTo ErrorLabel
        End If
        ' A lost session sends the user back to login with a timeout flag before any control
        ' values are read.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As ADODB.Recordset

        ' Slots 0 to 255 hold one SQL assignment each. Slots 0-16 are always filled, slots 17-20
        ' only when the matching date is entered, and slots 21-24 depend on add or update.
        Dim arrFields(255) As Object
        Dim RecordID As Object
        Dim NotificationID As Object
        Dim NotificationChained As Object
        Dim strName As String
        Dim UserName As String
        Dim objBiz As Object


        Dim DateAdded As String
        'Check permissions and see if they are allowed to Add/Modify Business Units
        If SaveBusinessUnit.Text = Application.Item(Session("Language") & " Save") Then
            ' The button caption selects the mode: if it equals the localized Save text this is a
            ' create check, otherwise a modify check. The login id has its single quotes doubled
            ' before it is passed on.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Business Unit") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        Else
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Modify a Business Unit") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        'Perform validation checks        


        If Trim(Name.Text).Length = 0 Then
            ' A name of only spaces counts as empty because it is trimmed first.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Business Unit Name") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If



        ' Each date is optional. A blank box passes, and only non-blank text that IsDate rejects
        ' stops the save.
        If IsNothing(StartDate.Text) = False Then
            If Trim(StartDate.Text) <> "" Then
                If IsDate(StartDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not the proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        If IsNothing(EndDate.Text) = False Then
            If Trim(EndDate.Text) <> "" Then
                If IsDate(EndDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not the proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If IsNothing(RenewalDate.Text) = False Then
            If Trim(RenewalDate.Text) <> "" Then
                If IsDate(RenewalDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewalt Date is not the proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If IsNothing(ExpiryDate.Text) = False Then
            If Trim(ExpiryDate.Text) <> "" Then
                If IsDate(ExpiryDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not the proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        rs = New ADODB.Recordset

        'clear the array that will be the listing of table columns
        For LoopCounter As Integer = 0 To 255
            ' Slots 17-20 keep this empty string when their date box is blank, so the array never
            ' holds Nothing in those positions.
            arrFields(LoopCounter) = ""
        Next

        'CREATE THE STRING REPRESENTING THE VALUES IN THE FIELDS BEING ADDED
        'The first three lines of code with an array and loop is to insert a blank SQL field for those columns not
        'being populated in the form
        'Instead of leaving them null which causes an error for the moveleft etc. functions which use the SQL call later

        'BusinessUnit Name
        strName = Replace(Trim(Name.Text), "'", "''")
        If Trim(Name.Text).Length() <> 0 Then
            ' Doubling single quotes keeps a name such as O'Neil inside the quoted SQL literal as
            ' O''Neil.
            arrFields(0) = "BusinessUnitName = '" & Replace(Trim(Name.Text), "'", "''") & "'"
        Else
            arrFields(0) = "BusinessUnitName = ''"
        End If

        'CompanyID
        If Trim(CompanyDropDown.Items(CompanyDropDown.SelectedIndex).Text).Length() <> 0 Then
            ' The selected item's Value must convert with CLng. A non-numeric value raises an
            ' error that goes to ErrorLabel when trapping is on.
            arrFields(1) = "CompanyID = " & CLng(CompanyDropDown.Items(CompanyDropDown.SelectedIndex).Value)
        Else
            arrFields(1) = "CompanyID = ''"
        End If

        'Company Name
        If Trim(CompanyDropDown.Items(CompanyDropDown.SelectedIndex).Text).Length() <> 0 Then
            arrFields(2) = "CompanyName = '" & Replace(CompanyDropDown.Items(CompanyDropDown.SelectedIndex).Text, "'", "''") & "'"
        Else
            arrFields(2) = "CompanyName = ''"
        End If

        'Address
        If Trim(Address.Text).Length() <> 0 Then
            arrFields(3) = "StreetAddress = '" & Replace(Trim(Address.Text), "'", "''") & "'"
        Else
            arrFields(3) = "StreetAddress = ''"
        End If


        'City
        If Trim(City.Text).Length() <> 0 Then
            arrFields(4) = "City = '" & Replace(Trim(City.Text), "'", "''") & "'"
        Else
            arrFields(4) = "City = ''"
        End If

        'State
        If Trim(State.Items(State.SelectedIndex).Value).Length() <> 0 Then
            ' The state list stores the item Value, while Status, Category and Connectivity below
            ' test Value but store the item Text.
            arrFields(5) = "StateProv = '" & Replace(Trim(State.Items(State.SelectedIndex).Value), "'", "''") & "'"
        Else
            arrFields(5) = "StateProv = ''"
        End If

        'Country 
        If Trim(Country.Text).Length() <> 0 Then
            arrFields(6) = "Country = '" & Replace(Trim(Country.Text), "'", "''") & "'"
        Else
            arrFields(6) = "Country = ''"
        End If

        'Zip 
        If Trim(Zip.Text).Length() <> 0 Then
            arrFields(7) = "PCode = '" & Replace(Trim(Zip.Text), "'", "''") & "'"
        Else
            arrFields(7) = "PCode = ''"
        End If

        'Website 
        If Trim(Website.Text).Length() <> 0 Then
            arrFields(8) = "WebSite = '" & Replace(Trim(Website.Text), "'", "''") & "'"
        Else
            arrFields(8) = "WebSite = ''"
        End If

        'Phone 
        If Trim(Phone.Text).Length() <> 0 Then
            arrFields(9) = "Phone = '" & Replace(Trim(Phone.Text), "'", "''") & "'"
        Else
            arrFields(9) = "Phone = ''"
        End If

        'Fax 
        If Trim(Fax.Text).Length() <> 0 Then
            arrFields(10) = "Fax = '" & Replace(Trim(Fax.Text), "'", "''") & "'"
        Else
            arrFields(10) = "Fax = ''"
        End If

        'Comment 
        If Trim(Comment.Text).Length() <> 0 Then
            arrFields(11) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            arrFields(11) = "Comments = ''"
        End If

        'Status 
        If Trim(Status.Items(Status.SelectedIndex).Value).Length() <> 0 Then
            ' The emptiness test uses Value but the stored text is Text, so an item with blank
            ' Value stores an empty Status even if its caption is not blank.
            arrFields(12) = "Status = '" & Replace(Trim(Status.Items(Status.SelectedIndex).Text), "'", "''") & "'"
        Else
            arrFields(12) = "Status = ''"
        End If


        'Category 
        If Trim(Category.Items(Category.SelectedIndex).Value).Length() <> 0 Then
            arrFields(13) = "Category = '" & Replace(Trim(Category.Items(Category.SelectedIndex).Text), "'", "''") & "'"
        Else
            arrFields(13) = "Category = ''"
        End If

        'Connectivity

        If Trim(Connectivity.Items(Connectivity.SelectedIndex).Value).Length() <> 0 Then
            arrFields(14) = "Connectivity = '" & Replace(Trim(Connectivity.Items(Connectivity.SelectedIndex).Text), "'", "''") & "'"
        Else
            arrFields(14) = "Connectivity = ''"
        End If

        'Vendor 
        If Trim(Vendor.Text).Length() <> 0 Then
            arrFields(15) = "Vendor = '" & Replace(Trim(Vendor.Text), "'", "''") & "'"
        Else
            arrFields(15) = "Vendor = ''"
        End If

        'SLA
        If Trim(SLA.SelectedItem.Text).Length() <> 0 Then
            arrFields(16) = "SLAName = '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "'"
        Else
            arrFields(16) = "SLAName = ''"
        End If


        Dim strQueryString As String
        If Trim(StartDate.Text) <> "" Then
            ' The date is rebuilt as year-month-day with no zero padding and a fixed 12:00:00
            ' time. Month 3, day 7 gives "-3-7", and any time typed by the user is dropped. Year,
            ' Month and Day parse the text with the current culture, the same way IsDate accepted
            ' it.
            strQueryString = CStr(Year(StartDate.Text)) + "-" + CStr(Month(StartDate.Text)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(StartDate.Text)) + " 12:00:00"
            arrFields(17) = "StartDate = '" & strQueryString & "'"
        End If
        If Trim(EndDate.Text) <> "" Then
            strQueryString = CStr(Year(EndDate.Text)) + "-" + CStr(Month(EndDate.Text)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(EndDate.Text)) + " 12:00:00"
            arrFields(18) = "EndDate = '" & strQueryString & "'"
        End If 'EndDate
        If Trim(RenewalDate.Text) <> "" Then
            strQueryString = CStr(Year(RenewalDate.Text)) + "-" + CStr(Month(RenewalDate.Text)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(RenewalDate.Text)) + " 12:00:00"
            arrFields(19) = "RenewalDate = '" & strQueryString & "'"
        End If 'RenewalDate     

        If Trim(ExpiryDate.Text) <> "" Then
            strQueryString = CStr(Year(ExpiryDate.Text)) + "-" + CStr(Month(ExpiryDate.Text)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(ExpiryDate.Text)) + " 12:00:00"
            arrFields(20) = "ExpiryDate = '" & strQueryString & "'"
        End If

        'Be sure to add a line for every new metadata field
        Dim dtNow As Date = Now
        ' The audit date uses today's date with the same fixed 12:00:00 time, so it records the
        ' day but not the time of the save.
        DateAdded = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(dtNow)) + " 12:00:00"


        'SUCCESS - ALL VALIDATION CHECKS WERE PASSED
        'If the DBID is undefined, this is an Add
        If Trim(DBID.Text).Length = 0 Then

            ' On an add, slots 21-24 hold the audit columns. Submitter and LastModifiedBy stay
            ' empty strings if the session login id is blank.
            arrFields(21) = "LastModifiedDate = '" & DateAdded & "'"
            arrFields(22) = "CreateDate = '" & DateAdded & "'"

            If Trim(Session("LoginID")).Length <> 0 Then
                arrFields(23) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                arrFields(24) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"

            End If

            ' Permission is checked again here by record mode (empty DBID), since the earlier
            ' check went by the button caption and the two can differ.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "You do not have permission to Create a Business Unit. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            '********* EasyAccess for Adds ********    

            objBiz = CreateObject("EasyAccess.biz")
            ' The save call returns the new key, and writing it into DBID makes the next save on
            ' this page take the update branch.
            RecordID = objBiz.EASave("BusinessUnit", "BusinessUnitID", arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID())
            DBID.Text = RecordID
            ' With a stored record, the journal, attributes and attachment controls are enabled.
            ' Deleting a journal entry stays disabled.
            JournalEntry.Visible = True
            SaveJournal.Visible = True
            SaveJournal.Enabled = True
            DeleteJournalEntry.Visible = True
            DeleteJournalEntry.Enabled = False
            DeleteJournalEntryYes.Visible = True
            DeleteJournalEntryNo.Visible = True
            JournalEntriesButton.Enabled = True
            JournalEntry.Enabled = True
            AttributesButton.Enabled = True
            Attachments.Enabled = True
            ' A grid type of "Clear" is switched to "JournalEntries" so the rebind below shows the
            ' new record's journal.
            If Session("BusinessUnitDatagridType") = "Clear" Then
                Session.Remove("BusinessUnitDatagridType")
                Session.Add("BusinessUnitDatagridType", "JournalEntries")
            End If

            Session.Remove("RecordLockBusinessUnitID")
            Session.Add("RecordLockBusinessUnitID", DBID.Text)
        Else
            ' On an update only slots 21-22 are used for audit columns, so slots 23-24 stay empty
            ' strings and the creation fields are not sent.
            arrFields(21) = "LastModifiedDate = '" & DateAdded & "'"
            If Trim(Session("LoginID")).Length <> 0 Then
                arrFields(22) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "You do not have permission to Modify a Business Unit. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Dim numBusinessUnitID As Integer
            ' DBID text is converted implicitly to Integer. Non-numeric text raises an error that
            ' goes to ErrorLabel when trapping is on.
            numBusinessUnitID = DBID.Text
            Dim strBusinessUnitID As String
            strBusinessUnitID = "BusinessUnitID = " & numBusinessUnitID
            Dim strCreatorID As String
            strCreatorID = Replace(Trim(Session("LoginID")), "'", "''")
            '*********EasyAccess for Updates*********
            objBiz = CreateObject("EasyAccess.biz")
            ' The update gets the key both as a number and as the "BusinessUnitID = n" filter,
            ' plus the quote-escaped login id.
            RecordID = objBiz.EAUpdate(numBusinessUnitID, "BusinessUnit", strBusinessUnitID, strCreatorID, arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID())
            ' This copies the trimmed name into Site, Organization, Department and
            ' Contact, matching what arrFields(0) stores. The session copy is refreshed
            ' afterwards, so a repeat save with the same name does not copy again.
            If Session("OriginalBusinessUnitName") <> Trim(Name.Text) Then

                ' Each table update uses a fresh object and releases the one before. All four
                ' filter on the same numeric BusinessUnitID.
                objBiz = CreateObject("EasyAccess.biz")
                RecordID = objBiz.EASQL("Update Site Set BusinessUnitName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where BusinessUnitID = " & numBusinessUnitID, Session("LoginType"), Session("LoginID"), Session.SessionID())
                'Change all related BusinessUnitName values on other cards linked to this record. 

                objBiz = Nothing
                objBiz = CreateObject("EasyAccess.biz")
                RecordID = objBiz.EASQL("Update Organization Set BusinessUnitName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where BusinessUnitID = " & numBusinessUnitID, Session("LoginType"), Session("LoginID"), Session.SessionID())
                'Change all related BusinessUnitName values on other cards linked to this record. 

                objBiz = Nothing
                objBiz = CreateObject("EasyAccess.biz")
                RecordID = objBiz.EASQL("Update Department Set BusinessUnitName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where BusinessUnitID = " & numBusinessUnitID, Session("LoginType"), Session("LoginID"), Session.SessionID())
                'Change all related BusinessUnitName values on other cards linked to this record.

                objBiz = Nothing
                objBiz = CreateObject("EasyAccess.biz")
                RecordID = objBiz.EASQL("Update Contact Set BusinessUnitName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where BusinessUnitID = " & numBusinessUnitID, Session("LoginType"), Session("LoginID"), Session.SessionID())
                'Change all related BusinessUnitName values on other cards linked to this record


                objBiz = Nothing
                ' A missing session value compares as an empty string, and the name is never empty
                ' here, so the copy runs when no original name was stored.
                Session.Remove("OriginalBusinessUnitName")
                Session.Add("OriginalBusinessUnitName", Trim(Name.Text))

            End If
        End If

        ' Both paths end with the lock key set to the current record id, including a newly
        ' assigned one.
        Session.Remove("RecordLockBusinessUnitID")
        Session.Add("RecordLockBusinessUnitID", DBID.Text)

        '*******CHECK NOTIFICATION CRITERIA IS A CREATION/MODIFY AND RUN IF NECESSARY
        NotificationID = DBID.Text
        UserName = Session("LoginID")

        Dim objNotificationBiz As Object
        objNotificationBiz = CreateObject("EasyAccess.biz")
        ' Notification criteria and the SLA check run after every successful add or update, keyed
        ' by the record id in DBID and the table name.
        NotificationChained = objNotificationBiz.CheckNotificationCriteria(NotificationID, UserName, "BusinessUnit", Session("LoginType"), Session("LoginID"), Session.SessionID())
        objNotificationBiz = Nothing

        objNotificationBiz = CreateObject("EasyAccess.biz")
        RecordID = objNotificationBiz.checkSLA(NotificationID, "BusinessUnit", Session("LoginType"), Session("LoginID"), Session.SessionID())
        objNotificationBiz = Nothing


        ' The caption changes to the localized modify text, so a later click takes the Modify
        ' permission check at the top.
        SaveBusinessUnit.Text = Application.Item(Session("Language") & " Modifyt")

        '**************************
        'cleanup of variables after add/modify function

        Erase arrFields

        objBiz = Nothing
        ' The grid is rebound with the session grid type, which the add path may just have set to
        ' JournalEntries.
        BindData(Session("BusinessUnitDatagridType"))
        ' Response.Redirect ends the request by throwing ThreadAbortException, which is why the
        ' handler below filters that exception out.
        Response.Redirect("BusinessUnit.aspx")

        ' Without this exit, a normal run would fall through into the error handler.
        Exit Sub

ErrorLabel:
        ' Double quotes in the error text are doubled and CR/LF become spaces, so the text stays
        ' inside one VBScript string literal on a single line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

End Class
