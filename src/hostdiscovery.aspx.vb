Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls
Imports Passwordstate

Partial Class hosts_hostdiscovery
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Registers the row handler during Init so that it runs for every row on every bind, including
    ''' the rebinds started by the timer, the menu actions and the grid layout changes.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        AddHandler RadGrid1.ItemDataBound, AddressOf RadGrid1_ItemDataBound
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The permission, impersonation and passive-node checks run only on the first request;
        ' postbacks keep whatever button state was set here.
        If Not Page.IsPostBack Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)
            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            ' Uses the same "HostsDiscoveryJobs" key and screen resolution that
            ' GridActionsComboBox_SelectedIndexChanged saves under, so a saved layout is restored
            ' here.
            GridSetting.LoadGridSettings("HostsDiscoveryJobs", Session("ScreenResolution"), RadGrid1)

            ' Must run before the next check because it is what sets Session("HostPermissions").
            QueryHostFeaturePermissions()

            If Session("HostPermissions") = False Then

                AddButton.ToolTip = "You can not been given access to this feature."
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"

            End If

            ' Comes after the permission check, so when both apply the impersonation tooltip
            ' replaces the access tooltip.
            If Session("ImpersonatingUser") = "True" Then

                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
                AddButton.ToolTip = "You cannot use this feature when impersonating another user's account."

            End If

            If Session("PassiveNode") = True Then

                ' we're currently working on the passive node, so we cant let them run/activate any of the Discovery Jobs
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
                GridActionsComboBox.Enabled = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' Resets all four session flags to the string "False", then sets a flag to "True" for each
    ''' matching feature name returned. An empty table leaves every flag "False", and feature names
    ''' not listed here are ignored.
    ''' </summary>
    Sub QueryHostFeaturePermissions()

        Session("HostDocLinkPermissions") = "False"
        Session("HostFolderPermissions") = "False"
        Session("HostPermissions") = "False"
        Session("RemoteSessionCredentialsPermissions") = "False"

        Dim dt As DataTable = FeaturePermission.QueryAllFeaturesAccess()

        For Each row As DataRow In dt.Rows

            If row("Feature") = "Host Document and External Link Permissions" Then Session("HostDocLinkPermissions") = "True"
            If row("Feature") = "Hosts Folder Permissions" Then Session("HostFolderPermissions") = "True"
            If row("Feature") = "Host Permissions" Then Session("HostPermissions") = "True"
            If row("Feature") = "Host Permissions" Then Session("HostPermissions") = "True"
            If row("Feature") = "Remote Session Credential Permissions" Then Session("RemoteSessionCredentialsPermissions") = "True"

        Next

        dt.Dispose()

    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click

        Response.Redirect("addhostjob.aspx")

    End Sub

    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditDiscoveryJob" Then
            ' Splits on character code 191, the same separator RadGrid1_ItemDataBound uses. The
            ' first field becomes the DiscoveryJobID query value and the second is kept in
            ' Session("JobType") for the edit page.
            Dim args As Array = e.CommandArgument.ToString.Split(New Char() {ChrW(191)})
            Session("JobType") = args(1)
            Response.Redirect("edithostjob.aspx?DiscoveryJobID=" & args(0))
        End If

    End Sub

    ''' <summary>
    ''' A value of "0" turns paging off and "Save" saves the current page size unchanged. Any other
    ''' value must be numeric and becomes the page size; for example "50" turns paging on, sets
    ''' PageSize to 50 and saves "50".
    ''' </summary>
    Protected Sub GridActionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim value As String = GridActionsComboBox.SelectedValue

        If value = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf value = "Save" Then
            value = CStr(RadGrid1.PageSize)
        Else
            RadGrid1.AllowPaging = True
            RadGrid1.PageSize = CInt(value)
        End If

        GridSetting.SaveGridSettings("HostsDiscoveryJobs", Session("ScreenResolution"), RadGrid1, value)
        ' Goes back to the first page so the grid does not stay on a page index beyond the new
        ' page count after the size changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Puts the combo back on its prompt text so the same choice can be picked again and fire
        ' this event.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim script As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", script, True)

    End Sub

    ''' <summary>
    ''' The value holds five fields in a fixed order: 0 job ID, 1 job name, 2 Enabled, 3
    ''' PermissionCount, 4 SiteID. The action is chosen by the item's display text, so renaming a
    ''' menu item in markup stops it from matching any case.
    ''' </summary>
    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)

        Dim args As Array = e.Item.Value.Split(New Char() {ChrW(191)})
        Dim theParamString As String
        Dim redirectUrl As String

        Select Case e.Item.Text

            Case "Run Discovery Job Now"

                ' Passes the job ID and the SiteID, fields 0 and 4.
                DiscoveryJob.RunDiscoveryJobNow(args(0), args(4))
                RadGrid1.Rebind()

            Case "Toggle Status - Enabled or Disabled"

                ' Passes the job's current Enabled value, field 2, along with its ID and name.
                DiscoveryJob.ToggleDiscoveryJob(args(0), args(1), args(2))
                RadGrid1.Rebind()

            Case "View Permissions"

                ' Only the job name is URL-encoded, because it is free text; the ID is placed in
                ' the URL as is.
                theParamString = "discoverypermissions.aspx?DiscoveryJobID=" & args(0) & "&JobName=" & Current.Server.UrlEncode(args(1))
                Response.Redirect(theParamString)

            Case "View Discovery Job History"

                redirectUrl = "/passwords/discovery/viewhistory.aspx?DiscoveryJobID=" & args(0) & "&JobName=" & Current.Server.UrlEncode(args(1)) & "&JobType=Hosts"
                Response.Redirect(redirectUrl)

            Case "Delete"

                DiscoveryJob.DeleteDiscoveryJob(args(0), args(1))
                RadGrid1.Rebind()

        End Select

    End Sub

    ''' <summary>
    ''' For each data row, joins the row's key values into one string and gives it to every item
    ''' under the menu's first top-level item, which is where RadMenu1_ItemClick reads it from.
    ''' </summary>
    Protected Sub RadGrid1_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs)

        If TypeOf e.Item Is GridDataItem Then

            Dim item As GridDataItem = e.Item
            Dim menu As RadMenu = item.FindControl("RadMenu1")
            Dim value As String = String.Join(ChrW(191), item.GetDataKeyValue("DiscoveryJobID"), item.GetDataKeyValue("JobName"), item.GetDataKeyValue("Enabled"), item.GetDataKeyValue("PermissionCount"), item.GetDataKeyValue("SiteID"))

            For Each menuItem As RadMenuItem In menu.Items(0).Items
                menuItem.Value = value
            Next

            ' A job with no permissions shows the warning image, and its link and menu are
            ' disabled, so none of its actions can be used from this row.
            If item.GetDataKeyValue("PermissionCount") = 0 Then
                item.FindControl("PermissionsImage").Visible = True
                DisableLinkButton(item.FindControl("LinkButton1"))
                menu.Enabled = False
            End If

        End If

    End Sub

    Public Shared Sub DisableLinkButton(ByVal linkButton As LinkButton)

        ' Removing the href stops navigation even in the rendered HTML, and the cursor and colour
        ' styles make the link look inactive.
        linkButton.Attributes.Remove("href")
        linkButton.Attributes.CssStyle(HtmlTextWriterStyle.Cursor) = "default"
        linkButton.Attributes.CssStyle(HtmlTextWriterStyle.Color) = "gray"
        linkButton.CssClass = "stLink_Disabled"

        If linkButton.Enabled Then
            linkButton.Enabled = False
        End If

        If linkButton.OnClientClick IsNot Nothing Then
            linkButton.OnClientClick = Nothing
        End If

    End Sub


    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        ' Called by the grid whenever it needs data, including after each Rebind; the empty string
        ' is passed as the query argument.
        RadGrid1.DataSource = DiscoveryJob.QueryHostsDiscoveryJobs("")

    End Sub


    Protected Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Refreshes the grid on each timer tick so that job status changes show up without any
        ' user action.
        RadGrid1.DataSource = DiscoveryJob.QueryHostsDiscoveryJobs("")
        RadGrid1.Rebind()

    End Sub


    Protected Sub ReturnButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnButton.Click

        Response.Redirect("default.aspx")

    End Sub

End Class
