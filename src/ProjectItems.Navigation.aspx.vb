' Handles the navigation links on the project items page. Each click handler saves pending edits
' through SaveDirtyData, sets any session flags its target page expects, and then redirects. Most
' handlers first write trace messages when session tracing is enabled. The two incident links also
' check read permission on the Incident module. The knowledgebase link copies the current
' incident's product, version, platform and database into the search-tier session keys before
' leaving.
Imports System
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing.Color

Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Any runtime error in this handler, including one raised by SaveDirtyData or
        ' CheckPermissions, jumps to the empty ReportError label, so the handler simply returns.
        On Error GoTo ReportError
        ' A Tracing value of "False" skips tracing outright. Any other value, including an empty
        ' session, still traces when RequestTraceSession is "True".
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("LinkButton3_Click", "Create a New Incident Button Clicked")
        End If
        
SkipTracing:
        ' Pending edits are saved before the permission test, so they are saved even when access
        ' is then refused.
        SaveDirtyData()
        
        'Test permissions.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ' The message text is looked up in application state under the language prefix joined
            ' to the English sentence. It is emitted as a client-side VBScript MsgBox. Because no
            ' redirect follows, the box appears when this page renders again.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        
        ' Remove followed by Add replaces any earlier value, so the key ends up holding "True" for
        ' Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        ' The redirect comes last so that the session flag is already stored when the next page
        ' loads.
        Response.Redirect("Incident.aspx")
        
ReportError:
        
    End Sub

    ''' <summary>
    ''' Mirrors LinkButton3_Click, including the permission test, but its target is Search.aspx with
    ''' priority-1 flags set.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("LinkButton1_Click", "Open a Priority 1 Incident Button Clicked")
        End If
 
SkipTracing:
        SaveDirtyData()
        
        'Test permissions.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        
        ' Both flags are written explicitly, with Priority1Redirect as "True" and
        ' OpenIncidentRedirect as "False". This keeps a "True" left by an earlier navigation from
        ' reaching Search.aspx alongside this one.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
        
ReportError:
        
    End Sub

    ''' <summary>
    ''' Unlike the other links, this one writes no trace.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' There is no On Error statement here, so an exception from SaveDirtyData or the session
        ' calls propagates to the page rather than being swallowed.
        SaveDirtyData()
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        
        ' Dropping the stored grid page means the project search does not resume at a previously
        ' viewed page.
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("ChangePassword_Click", "Change Password Button Clicked")
        End If
 
SkipTracing:
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        
ReportError:
        
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("SearchButton_Click", "Search Projects Button Clicked")
        End If
 
SkipTracing:
        SaveDirtyData()
        ' This reaches the same page as LinkButton2 but sets no OpenProjectRedirect flag and keeps
        ' ProjectSearchDatagridPage, so any stored grid page survives.
        Response.Redirect("ProjectSearch.aspx")
        
ReportError:
        
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Knowledgebase_Click", "Open Knowledgebase Link Clicked")
        End If
 
SkipTracing:
        SaveDirtyData()
        ' Each tier key is removed first and re-added only when the matching incident value
        ' exists. For example, with IncidentProduct set and IncidentVersion empty, KBSearchTier1
        ' holds the product and KBSearchTier2 stays absent instead of keeping an older value.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        ' Marks the knowledgebase search as coming from an incident, alongside the tier keys set
        ' above.
        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")
        Response.Redirect("KnowledgebaseSearch.aspx")
        
ReportError:
        
    End Sub

    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Project_Click", "Project Link Clicked")
        End If
 
SkipTracing:
        ' From here on, the handlers only trace, save and redirect. None of them changes session
        ' state or checks permissions.
        SaveDirtyData()
        Response.Redirect("Project.aspx")
        
ReportError:
        
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Resources_Click", "Project Resources Link Clicked")
        End If
 
SkipTracing:
        ' SaveDirtyData runs before every redirect so that edits on this page are not lost when
        ' the browser moves on.
        SaveDirtyData()
        Response.Redirect("ProjectResources.aspx")
        
ReportError:
        
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Phases_Click", "Project Phases Link Clicked")
        End If
 
SkipTracing:
        ' Same sequence as Resources_Click, except that the target is the phases page.
        SaveDirtyData()
        Response.Redirect("ProjectPhases.aspx")
        
ReportError:
        
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Associations_Click", "Project Associations Link Clicked")
        End If
 
SkipTracing:
        ' Same sequence, targeting the associations page. Errors still end quietly at ReportError.
        SaveDirtyData()
        Response.Redirect("ProjectAssociations.aspx")
        
ReportError:
        
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Attachments_Click", "Project Attachments Link Clicked")
        End If
 
SkipTracing:
        ' Same sequence, targeting the attachments page.
        SaveDirtyData()
        Response.Redirect("ProjectAttachments.aspx")
        
ReportError:
        
    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        On Error GoTo ReportError
        If Session("Tracing") = "False" Then GoTo SkipTracing
        If Session("Tracing") = "True" OR Session("RequestTraceSession") = "True" Then
            Trace.Write("Page: " & Request.ServerVariables("SCRIPT_NAME"))
            Trace.Write("Tracking_Click", "Project Tracking Link Clicked")
        End If
 
SkipTracing:
        ' The last link follows the same save-then-redirect order. Swapping the two would leave
        ' unsaved edits behind.
        SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")
        
ReportError:
        
    End Sub

End Class
