<%@ Page Title="Gestione eventi" Language="vb" EnableEventValidation="false" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="gestioneeventi.aspx.vb" Inherits="WebApplication7.WebForm4" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" />
    <asp:Button ID="btnUtenti" runat="server" Text="Utenti" />
    <asp:Button ID="btnCreaEvento" runat="server" Text="Crea evento" />
    <asp:Button ID="btnExport0" runat="server" Text="Riepilogo" />
    <asp:Button ID="btnStorico" runat="server" Text="Storico" />
    <asp:Button ID="btnAggiornaUt" runat="server" Text="Aggiorna" />
    <asp:Button ID="btnExport" runat="server" Text="Esporta" /><br />
    <asp:Label ID="lblErrori" runat="server" ForeColor="Red"></asp:Label><br />
    <asp:Button ID="btnSinistra" runat="server" Text="&lt;" />
    <asp:Button ID="btnDestra" runat="server" Text="&gt;" />
    <asp:GridView ID="grdUtentiEventi" runat="server" AutoGenerateEditButton="True" AllowPaging="True">
        <PagerSettings Visible="False" />
    </asp:GridView>
    <asp:Button ID="btnUtentiMeno" runat="server" Text="Utenti -" />
    <asp:Button ID="btnUtentiPiu" runat="server" Text="Utenti +" />
    <asp:GridView ID="grdEventi" runat="server" DataSourceID="SqlDataSource1"></asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:Rievocazioni %>"
        SelectCommand="SELECT evento, TitoloEvento, DataEvento, Luogo, Totale FROM tblEventi ORDER BY evento"></asp:SqlDataSource>
</asp:Content>
