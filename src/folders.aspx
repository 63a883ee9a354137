<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="folders.aspx.vb" Inherits="admin_passwords_folders" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<html>
<head id="Head1" runat="server"><title>Password Folders</title><asp:Literal ID="litHead" runat="server" /></head>
<body>
<form id="form1" runat="server">
<telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
<telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<script>
function displayPopupMessage(text) { alert(text); }
function displayDeleteFinished() { alert('The delete has finished.'); }
function openMyRadWindow(url, width, height) { window.open(url, '', 'width=' + width + ',height=' + height); }
function exportPasswords(id, name) {
document.getElementById('<%= PasswordListID.ClientID %>').value = id;
document.getElementById('<%= FolderName.ClientID %>').value = name;
openMyRadWindow('/zippassword.aspx', 400, 200);
}
</script>
</telerik:RadCodeBlock>
<h1><asp:Image ID="Image2" runat="server" ImageUrl="~/blank.gif" /> Password Folders</h1>
<div id="Add_Div" runat="server"><a href="/passwords/shared/addfolder.aspx">Add Folder</a></div>
<div id="GridActions" runat="server">
<telerik:RadComboBox ID="GridActionsComboBox" runat="server" AutoPostBack="true"><Items>
<telerik:RadComboBoxItem Text="Grid Layout Actions..." Value="Grid Layout Actions..." />
<telerik:RadComboBoxItem Text="10 rows" Value="10" />
<telerik:RadComboBoxItem Text="25 rows" Value="25" />
<telerik:RadComboBoxItem Text="All rows" Value="0" />
<telerik:RadComboBoxItem Text="Save" Value="Save" />
</Items></telerik:RadComboBox>
<asp:LinkButton ID="ToggleIDsButton" runat="server" Text="Show/Hide IDs" />
</div>
<telerik:RadAjaxPanel ID="MainPanel" runat="server">
<telerik:RadGrid ID="RadGrid1" runat="server" AllowPaging="true" AllowFilteringByColumn="true" AutoGenerateColumns="false">
<MasterTableView><Columns>
<telerik:GridBoundColumn DataField="PasswordListID" HeaderText="ID" UniqueName="PasswordListID" />
<telerik:GridTemplateColumn DataField="PasswordList" HeaderText="Folder" UniqueName="PasswordList"><ItemTemplate>
<asp:LinkButton ID="EditFolderButton" runat="server" CommandName="EditFolder" CommandArgument='<%# Eval("PasswordListID") %>' Text='<%# Eval("PasswordList") %>' />
</ItemTemplate></telerik:GridTemplateColumn>
<telerik:GridTemplateColumn UniqueName="Actions"><ItemTemplate>
<telerik:RadMenu ID="RadMenu1" runat="server" OnItemClick="RadMenu1_ItemClick"><Items>
<telerik:RadMenuItem runat="server" Text="View Folder Permissions" Value='<%# Eval("PasswordListID") & ChrW(191) & Eval("PasswordList") %>' />
<telerik:RadMenuItem runat="server" Text="View Nested Password Lists" Value='<%# Eval("PasswordListID") & ChrW(191) & Eval("PasswordList") %>' />
<telerik:RadMenuItem runat="server" Text="Delete Folder" Value='<%# Eval("PasswordListID") & ChrW(191) & Eval("PasswordList") %>' />
<telerik:RadMenuItem runat="server" Text="Delete Folder and all Nested Items" Value='<%# Eval("PasswordListID") & ChrW(191) & Eval("PasswordList") %>' />
<telerik:RadMenuItem runat="server" Text="Export Passwords" NavigateUrl='<%# "javascript:exportPasswords(" & Eval("PasswordListID") & "," & HttpUtility.JavaScriptStringEncode(Eval("PasswordList"), True) & ")" %>' />
</Items></telerik:RadMenu>
</ItemTemplate></telerik:GridTemplateColumn>
</Columns></MasterTableView>
</telerik:RadGrid>
</telerik:RadAjaxPanel>
<input type="hidden" id="PasswordListID" runat="server" />
<input type="hidden" id="FolderName" runat="server" />
<asp:LinkButton ID="ExportPasswordsButton" runat="server" Style="display: none" />
</form>
</body>
</html>
