<%@ Page AutoEventWireup="false" CodeBehind="StockCardMaterialPerDay.aspx.vb" Inherits="Inventory_Stock" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>Stock card</title>
</head>
<body>
<form id="form1" runat="server">
  <input type="hidden" id="selInventoryID" runat="server" />
  <div style="display:none">
    <asp:Label ID="lh1" runat="server" /><asp:Label ID="lh2" runat="server" /><asp:Label ID="lh3" runat="server" />
    <asp:Label ID="lblSummary" runat="server" /><asp:Label ID="lblDocDate" runat="server" />
    <asp:Label ID="lblProductCode" runat="server" /><asp:Label ID="lblProductName" runat="server" />
    <asp:Label ID="lblUseAmount" runat="server" /><asp:Label ID="lblProductUseMaterial" runat="server" />
  </div>
  <table>
    <tr><td><asp:Label ID="lb1" runat="server" /></td><td></td></tr>
    <tr>
      <td><asp:Label ID="lblInventoryGroup" runat="server" /></td>
      <td><asp:Panel ID="pnlInventoryGroup" runat="server"><div id="chkInvGroup" runat="server">
        <asp:CheckBoxList ID="chkbInventoryGroup" runat="server" AutoPostBack="true" RepeatDirection="Horizontal" />
      </div></asp:Panel></td>
    </tr>
    <tr>
      <td><asp:Label ID="lb2" runat="server" /></td>
      <td><asp:Panel ID="pnlInventory" runat="server">
        <asp:CheckBox ID="chkSelectAllInventory" runat="server" onclick="var s=document.getElementById('chkSelectAllInventory').checked,c=document.querySelectorAll('#chkbInventory input');for(var i=0;i&lt;c.length;i++)c[i].checked=s;" />
        <asp:CheckBoxList ID="chkbInventory" runat="server" RepeatDirection="Horizontal" />
      </asp:Panel></td>
    </tr>
    <tr>
      <td><asp:Label ID="lb4" runat="server" /></td>
      <td><asp:DropDownList ID="ddlMaterialGroup" runat="server" AutoPostBack="true" /></td>
      <td><asp:Label ID="lb7" runat="server" /></td>
      <td>
        <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" /><asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" /><asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="RdoDocs_DdlDay" Text="*" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="RdoDocs_DdlMonth" Text="*" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="RdoDocs_DdlYear" Text="*" />
      </td>
    </tr>
    <tr>
      <td><asp:Label ID="lb5" runat="server" /></td>
      <td><asp:DropDownList ID="ddlMaterialDept" runat="server" AutoPostBack="true" /></td>
      <td><asp:Label ID="lb8" runat="server" /></td>
      <td>
        <asp:DropDownList ID="RdoDues_DdlDay" runat="server" /><asp:DropDownList ID="RdoDues_DdlMonth" runat="server" /><asp:DropDownList ID="RdoDues_DdlYear" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="RdoDues_DdlDay" Text="*" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="RdoDues_DdlMonth" Text="*" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="RdoDues_DdlYear" Text="*" />
      </td>
    </tr>
    <tr>
      <td><asp:Label ID="lblMaterial" runat="server" /></td>
      <td><asp:DropDownList ID="ddlMaterial" runat="server" /></td>
      <td colspan="2"><button id="btnSearch" runat="server" type="submit"></button></td>
    </tr>
    <tr>
      <td><asp:Label ID="lblSearchBy" runat="server" /> <asp:Label ID="lb6" runat="server" /></td>
      <td><asp:TextBox ID="txtMaterialCode" runat="server" /></td>
      <td colspan="2"><div id="xButton" runat="server"><button id="btnExportExcel" runat="server" type="submit"></button></div></td>
    </tr>
  </table>
  <div id="ResultSearchText" runat="server" style="text-align:center"></div>
  <div style="text-align:right"><asp:Label ID="lblCreateReportDate" runat="server" /></div>
  <asp:Label ID="msgResponse" runat="server" ForeColor="Red" />
  <div id="responseText" runat="server"></div>
</form>
</body>
</html>
