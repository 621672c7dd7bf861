<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="hostdiscovery.aspx.vb" Inherits="hosts_hostdiscovery" ViewStateEncryptionMode="Always" %>


<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<link href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-3.4.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8806.min.js"></script>
<title></title>
<asp:Literal ID="litHead" runat="server" />
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<telerik:RadCodeBlock runat="server"><%=Telerik.Web.SkinRegistrar.GetWebResourceUrl(Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %></telerik:RadCodeBlock>
<script type="text/javascript">

    function onGridMenuClicked(sender, eventArgs) {
        var item = eventArgs.get_item();

        // ¿ is used so we can extract multiple values
        // Arg(0) = DiscoveryJobID 
        // Arg(1) = JobName
        // Arg(2) = Enabled 
        // Arg(3) = PermissionCount 
        // Arg(4) = SiteID 

        if (item.get_text() == 'Delete') {
            var alertMessage = "Are you sure you want to delete the selected Discovery Job?";
            var proceed = confirm(alertMessage);
            if (!proceed) {
                eventArgs.set_cancel(true);
                sender.findItemByValue("RootMenu").close();
            }
            else
                displayPopupMessage('Discovery Job Successfully Deleted');
        }

        if (item.get_text() == 'Run Discovery Job Now') {
            var commandArgs = item.get_value().split("¿");
            var alertMessage = "Are you sure you want to run the Discovery Job now?";
                        
            var proceed = confirm(alertMessage);
            if (!proceed) {
                eventArgs.set_cancel(true);
                sender.findItemByValue("RootMenu").close();
            }
            else
                if (commandArgs[4] == '0')
                    displayPopupMessage('Discovery Job Updated to Execute Now.');
                else                
                    displayPopupMessage('Discovery Job Updated to Execute Now - waiting for next Agent Poll.');
        }
    }

</script>
</telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
    <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
    <asp:Timer ID="Timer1" runat="server" Interval="30000" />
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" AsyncPostBackTimeout="3600">
        <AjaxSettings>

            <telerik:AjaxSetting AjaxControlID="RadGrid1">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1"/>
                </UpdatedControls>
            </telerik:AjaxSetting>

            <telerik:AjaxSetting AjaxControlID="Timer1">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" UpdatePanelRenderMode="Inline"/>
                </UpdatedControls>
            </telerik:AjaxSetting>

        </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
         <div class="title"><asp:Image ID="Image2" runat="server" ImageUrl="~/images/black-discover-hosts-16.png" ImageAlign="Baseline" />&nbsp;Host Discovery Jobs</div> 
    <div class="line" style="width: 240px;"></div>  
    <div>Below are all the Host Discovery jobs added to Passwordstate, for querying Active Directory for host records.<br /><br />
    </div>
    
     <telerik:RadGrid ID="RadGrid1" runat="server" AllowPaging="True" AllowSorting="true" Skin="Metro" AutoGenerateColumns="False" AllowColumnResize="True" PageSize="10" ShowStatusBar="True" EnableLinqExpressions="False">

                <MasterTableView DataKeyNames="DiscoveryJobID,JobName,Enabled,PermissionCount,JobType,SiteID,JobType" ClientDataKeyNames="DiscoveryJobID,JobName,Enabled,PermissionCount,SiteID,JobType" AllowFilteringByColumn="true" PagerStyle-Mode="NextPrevAndNumeric">
                    
                    <Columns>
                       
                        <telerik:GridTemplateColumn DataField="DiscoveryJobID" UniqueName="DiscoveryJobID" SortExpression="DiscoveryJobID" HeaderText="DiscoveryJobID" DataType="System.Int32" Visible="false">
                            <ItemTemplate>
            <%#Eval("DiscoveryJobID")%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>


                        <telerik:GridTemplateColumn UniqueName="ActionsColumn" HeaderText="Actions" AllowFiltering="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Left" HeaderStyle-Width="60" ItemStyle-Width="60">
                            <ItemTemplate>
        <telerik:RadMenu ID="RadMenu1" runat="server" Skin="Metro" style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" BorderColor="Transparent" BackColor="Transparent" ForeColor="Transparent" ClickToOpen="true" ExpandAnimation-Duration="1" CollapseAnimation-Duration="1" OnItemClick="RadMenu1_ItemClick">
                                    <Items>
                                        <telerik:RadMenuItem runat="server" GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" PostBack="false" style="height:18px; margin-top: -2px; cursor: pointer;" ImageUrl="~/images/action3.png" HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png" Value="RootMenu">
                                            <Items>
                                                <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Delete" ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;" />
                                    
                                                <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Run Discovery Job Now" ImageUrl="~/images/black-password-sync-tasks-16.png" style="cursor: pointer;" />
                                                <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Toggle Status - Enabled or Disabled" ImageUrl="~/images/black-toggle-16.png" style="cursor: pointer;" />
                               
                                                <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="View Discovery Job History" ImageUrl="~/images/black-history-16.png" style="cursor: pointer;" />
                                                <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="View Permissions" ImageUrl="~/images/black-user-accounts-16.png" style="cursor: pointer;" />
                                            </Items>
                                        </telerik:RadMenuItem>
                                    </Items>
                                </telerik:RadMenu>
                    </ItemTemplate>
                        </telerik:GridTemplateColumn>


                        <telerik:GridTemplateColumn UniqueName="JobName" DataField="JobName" SortExpression="JobName" HeaderText="Job Name" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left">
                            <ItemTemplate>
            <asp:LinkButton ID="LinkButton1" runat="server" CssClass="GridHyperlink" CommandName="EditDiscoveryJob" CommandArgument='<%#String.Format("{0}¿{1}", Eval("DiscoveryJobID"), HttpUtility.HtmlEncode(Eval("JobType")))%>'><%#HttpUtility.HtmlEncode(Eval("JobName"))%></asp:LinkButton>
            <asp:Image runat="server" ID="PermissionsImage" BorderWidth="0" ImageUrl="~/images/black-alert-16.png" Visible="false" ToolTip="You do not have permissions to view or administer settings and permissions for this Discovery Job." Style="vertical-align: middle;"/>
            </ItemTemplate>
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="JobDescription" UniqueName="JobDescription" SortExpression="JobDescription" HeaderText="Description" DataType="System.String">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("JobDescription"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="JobType" UniqueName="JobType" SortExpression="JobType" HeaderText="Job Type" DataType="System.String" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" HeaderStyle-Width="230" Reorderable="false">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("JobType"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="SiteLocation" UniqueName="SiteLocation" SortExpression="SiteLocation" HeaderText="Site Location" DataType="System.String" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" HeaderStyle-Width="230" Reorderable="false">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("SiteLocation"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="DiscoveryTime" UniqueName="DiscoveryTime" SortExpression="DiscoveryTime" HeaderText="Run Discovery At" DataType="System.String">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("DiscoveryTime"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="ScheduleType" UniqueName="ScheduleType" SortExpression="ScheduleType" HeaderText="Schedule Type" DataType="System.String" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("ScheduleType"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="InProgress" UniqueName="InProgress" SortExpression="InProgress" HeaderText="In Progress" DataType="System.String" HeaderStyle-Width="110" ItemStyle-Width="110" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                            <ItemTemplate><asp:Image ID="InProgressImage" runat="server" BorderWidth="0" Style="vertical-align: middle;" ImageUrl=<%#IIf(DataBinder.Eval(Container.DataItem, "InProgress") = "True", "~/images/progress.gif", "~/images/spacer.gif")%>>                             
                                </asp:Image>
        </ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="DiscoveryTook" UniqueName="DiscoveryTook" SortExpression="DiscoveryTook" HeaderText="Last Discovery Took" HeaderStyle-Width="140" ItemStyle-Width="140" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" DataType="System.String">
                            <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("DiscoveryTook"))%></ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>

                        <telerik:GridTemplateColumn DataField="SimulationMode" UniqueName="SimulationMode" SortExpression="SimulationMode" HeaderText="Simulation Mode" DataType="System.Boolean" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" HeaderStyle-Width="130" Reorderable="false">
                            <ItemTemplate><asp:Image ID="SimulationMode" runat="server" BorderWidth="0" Style="vertical-align: middle;" ImageUrl=<%#IIf(DataBinder.Eval(Container.DataItem, "SimulationMode").ToString() = "True", "/images/yes.png", "~/images/spacer.gif")%>>                             
                                </asp:Image>
        </ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>                        

                        <telerik:GridTemplateColumn DataField="Enabled" UniqueName="Enabled" SortExpression="Enabled" HeaderText="Enabled" DataType="System.Boolean" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" HeaderStyle-Width="100" Reorderable="false">
                            <ItemTemplate><asp:Image ID="EnabledImage" runat="server" BorderWidth="0" Style="vertical-align: middle;" ImageUrl=<%#IIf(DataBinder.Eval(Container.DataItem, "Enabled").ToString() = "False", "/images/no.png", "/images/yes.png")%>>                             
                                </asp:Image>
        </ItemTemplate>
                            <ItemStyle />
                        </telerik:GridTemplateColumn>
                            
                    </Columns>
                </MasterTableView>
                <GroupingSettings CaseSensitive="false" />
                <ClientSettings AllowColumnsReorder="True" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true">

                    <Selecting AllowRowSelect="false" />
                    <Resizing AllowResizeToFit="True" AllowColumnResize="True" AllowRowResize="False" ResizeGridOnColumnResize="False" ClipCellContentOnResize="False" EnableRealTimeResize="False" />
                          
                </ClientSettings>                      
                    
                <FilterMenu Skin="Metro" EnableTheming="true">
                     <CollapseAnimation Type="OutQuint" Duration="200"></CollapseAnimation>
                </FilterMenu>

            </telerik:RadGrid>
    <div style="margin-top: 8px;">
        <asp:LinkButton ID="ReturnButton" runat="server" CssClass="stLink" CausesValidation="false">Return to Hosts Home</asp:LinkButton>&nbsp;|&nbsp;
        <asp:LinkButton ID="AddButton" runat="server" CssClass="stLink" CausesValidation="false">Add Discovery Job</asp:LinkButton>&nbsp;|&nbsp;
    <div id="GridActions" runat="server" style="display:inline;">
        <telerik:RadComboBox ID="GridActionsComboBox" runat="server" Skin="Metro" Width="160px" AutoPostBack="true" OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem runat="server" Text="Grid Layout Actions..." Font-Italic="true" />
                <telerik:RadComboBoxItem runat="server" Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                
                <telerik:RadComboBoxItem runat="server" Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />
            </Items>
        </telerik:RadComboBox>
    </div>
    </div>
    </div>
            </div>
    </telerik:RadAjaxPanel>
    </div>
    

    </form>
</body>
</html>
