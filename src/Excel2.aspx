<%@ Page Title="Riepilogo" Language="vb" EnableEventValidation="false" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="WebForm8.aspx.vb" Inherits="WebApplication7.WebForm8" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" />
    <asp:Button ID="btnEventi0" runat="server" Text="Esporta" />
    <asp:GridView ID="grdExcel" runat="server"></asp:GridView>
</asp:Content>
