<%@ Page Title="Benvenuto" Language="vb" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="WebForm2.aspx.vb" Inherits="WebApplication7.WebForm2" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" />
    <asp:Button ID="btnUtenti" runat="server" Text="Utenti" />
    <asp:Button ID="btnCreaEvento" runat="server" Text="Crea evento" />
</asp:Content>
