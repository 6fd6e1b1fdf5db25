<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="SearchDocumentPrefinish.aspx.vb" Inherits="Inventory_SearchDocumentPrefinish" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="lb1" runat="server" /></h3>
        <p>
            <asp:Label ID="lb2" runat="server" /> <asp:DropDownList ID="ddlInv" runat="server" />
            <button id="btnSearchDocument" runat="server"></button>
            <button id="btnBack" runat="server"></button>
        </p>
        <p><asp:Label ID="lb5" runat="server" /> <asp:DropDownList ID="ddlDocumentStatus" runat="server" /></p>
        <p>
            <asp:Label ID="lb3" runat="server" />
            <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
            <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
            <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
        </p>
        <p>
            <asp:Label ID="lb4" runat="server" />
            <asp:DropDownList ID="RdoDoce_DdlDay" runat="server" />
            <asp:DropDownList ID="RdoDoce_DdlMonth" runat="server" />
            <asp:DropDownList ID="RdoDoce_DdlYear" runat="server" />
        </p>
        <div id="responseText" runat="server"></div>
    </form>
</body>
</html>
