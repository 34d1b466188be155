<%@ Page AutoEventWireup="false" CodeBehind="SearchDocumentForPrintBarcode.aspx.vb" Inherits="Inventory_SearchDocumentForPrintBarcode" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Search Document</title>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr>
                <td><asp:Label ID="lb1" runat="server" /></td>
                <td><asp:DropDownList ID="ddlInv" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lb2" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="ddlDocumentType" runat="server">
                        <asp:ListItem Value="12">Prefinish Document</asp:ListItem>
                        <asp:ListItem Value="2">Receive from Purchase Order</asp:ListItem>
                    </asp:DropDownList>
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb3" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb4" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDoce_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDoce_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDoce_DdlYear" runat="server" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb5" runat="server" /></td>
                <td><asp:DropDownList ID="ddlDocumentStatus" runat="server" /></td>
            </tr>
        </table>
        <button id="btnSearchDocument" runat="server"></button>
        <button id="btnBack" runat="server"></button>
        <div id="responseText" runat="server"></div>
    </form>
</body>
</html>
