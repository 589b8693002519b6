<%@ Page Title="Pagina utente" Language="vb" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="paginautente.aspx.vb" Inherits="WebApplication7.WebForm5" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnAggiornaUt" runat="server" Text="Aggiorna" /><br />
    <asp:Label ID="lblErrori" runat="server" ForeColor="Red"></asp:Label><br />
    <asp:Button ID="btnSinistra" runat="server" Text="&lt;" />
    <asp:Button ID="btnDestra" runat="server" Text="&gt;" />
    <asp:GridView ID="grdUtente" runat="server" AutoGenerateEditButton="True"></asp:GridView>
    <h3>Altri utenti</h3>
    <asp:Button ID="btnSinistraAltri" runat="server" Text="&lt;" />
    <asp:Button ID="btnDestraAltri" runat="server" Text="&gt;" />
    <asp:GridView ID="grdAltriUtenti" runat="server" AllowPaging="True">
        <PagerSettings Visible="False" />
    </asp:GridView>
    <asp:Button ID="btnUtentiMeno" runat="server" Text="Utenti -" />
    <asp:Button ID="btnUtentiPiu" runat="server" Text="Utenti +" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1"></asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:Rievocazioni %>"
        SelectCommand="SELECT evento, TitoloEvento, Descrizione, DataEvento, Luogo FROM tblEventi ORDER BY DataEvento"></asp:SqlDataSource>
</asp:Content>
