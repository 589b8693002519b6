<%@ Page Title="Utenti" Language="vb" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="WebForm3.aspx.vb" Inherits="WebApplication7.WebForm3" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" />
    <asp:Button ID="btnAggiornaUt" runat="server" Text="Aggiorna" />
    <h3>Nuovo utente</h3>
    <asp:Panel ID="pnlCatchCmapi" runat="server">
        Utente <asp:TextBox ID="txtUtente" runat="server"></asp:TextBox><br />
        Nome <asp:TextBox ID="txtNome" runat="server"></asp:TextBox><br />
        Cognome <asp:TextBox ID="txtCognome" runat="server"></asp:TextBox><br />
        Password <asp:TextBox ID="txtPassword" runat="server" TextMode="Password"></asp:TextBox><br />
        Conferma password <asp:TextBox ID="txtPasswordC" runat="server" TextMode="Password"></asp:TextBox><br />
        <asp:CheckBox ID="cbxAdmin" runat="server" Text="Amministratore" /><br />
        <asp:Label ID="lblErrori" runat="server"></asp:Label><br />
        <asp:Button ID="btnSalvaUtente" runat="server" Text="Salva" />
        <asp:Button ID="btnAnnullaC" runat="server" Text="Annulla" />
    </asp:Panel>
    <h3>Famiglia</h3>
    <asp:Panel ID="pnlCatchCmapi0" runat="server">
        Padre <asp:TextBox ID="txtPadre" runat="server"></asp:TextBox><br />
        Figlio <asp:TextBox ID="txtFiglio" runat="server"></asp:TextBox><br />
        <asp:Label ID="lblErrori0" runat="server"></asp:Label><br />
        <asp:Button ID="btnSalvaRelazione" runat="server" Text="Salva" />
        <asp:Button ID="btnAnnullaC0" runat="server" Text="Annulla" />
    </asp:Panel>
    <asp:GridView ID="GridView3" runat="server" DataSourceID="SqlDataSource1"></asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:Rievocazioni %>"
        SelectCommand="SELECT Utente, Cognome, Nome, admin FROM tblUtenti ORDER BY Utente"></asp:SqlDataSource>
    <asp:GridView ID="GridView2" runat="server" DataSourceID="SqlDataSource2"></asp:GridView>
    <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:Rievocazioni %>"
        SelectCommand="SELECT padre, figlio FROM tblfamiglie ORDER BY padre, figlio"></asp:SqlDataSource>
    <asp:Button ID="btnEventi1" runat="server" Text="Eventi" />
</asp:Content>
