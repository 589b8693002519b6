<%@ Page Title="Storico eventi" Language="vb" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="WebForm7.aspx.vb" Inherits="WebApplication7.WebForm7" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" /><br />
    <asp:Label ID="Label2" runat="server" Text="Storico eventi"></asp:Label><br />
    <asp:Button ID="btnSinistra" runat="server" Text="&lt;" />
    <asp:Button ID="btnDestra" runat="server" Text="&gt;" />
    <asp:GridView ID="grdUtentiEventi" runat="server" AllowPaging="True">
        <PagerSettings Visible="False" />
    </asp:GridView>
    <asp:Button ID="btnUtentiMeno" runat="server" Text="Utenti -" />
    <asp:Button ID="btnUtentiPiu" runat="server" Text="Utenti +" />
</asp:Content>
