<%@ Page AutoEventWireup="false" Inherits="MaxMinFrontEndNornenia.WebForm1" %>
<html>
<body>
    <form id="Form1" runat="server">
        <asp:Label id="Label1" runat="server" Text="Manufacturing By Machine Report" />
        <asp:Label id="Label2" runat="server" Text="Year:" />
        <asp:DropDownList id="lstPicYear" runat="server">
            <asp:ListItem>2003</asp:ListItem>
            <asp:ListItem>2004</asp:ListItem>
            <asp:ListItem>2005</asp:ListItem>
        </asp:DropDownList>
        <asp:Button id="cmdExecute" runat="server" Text="Execute" />
    </form>
</body>
</html>
