<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="WebForm1.aspx.vb" Inherits="WebApplication7.WebForm1" %>

<!DOCTYPE html>
<html>
<head runat="server">
    <title>Accesso</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>
            Utente <asp:TextBox ID="txtUtente" runat="server"></asp:TextBox><br />
            Password <asp:TextBox ID="txtPassword" runat="server"></asp:TextBox><br />
            <asp:Button ID="btnAccedi" runat="server" Text="Accedi" /><br />
            <asp:Label ID="lblErrori" runat="server"></asp:Label><br />
            <asp:Label ID="lblIp" runat="server"></asp:Label>
        </div>
    </form>
</body>
</html>
