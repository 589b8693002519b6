<%@ Page Title="Crea evento" Language="vb" AutoEventWireup="false" MasterPageFile="~/Site1.Master" CodeBehind="CreaEvento.aspx.vb" Inherits="WebApplication7.WebForm6" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnEventi" runat="server" Text="Eventi" />
    <asp:Button ID="btnUtenti" runat="server" Text="Utenti" /><br />
    <asp:Label ID="lblErrori0" runat="server"></asp:Label>
    <asp:Panel ID="pnlCatchCmapi" runat="server">
        Evento <asp:TextBox ID="txtEvento" runat="server"></asp:TextBox><br />
        Titolo <asp:TextBox ID="txtTitoloEvento" runat="server"></asp:TextBox><br />
        Descrizione <asp:TextBox ID="txtDescrizione" runat="server"></asp:TextBox><br />
        Luogo <asp:TextBox ID="txtLuogo" runat="server"></asp:TextBox><br />
        Data <asp:Calendar ID="calData" runat="server"></asp:Calendar>
        <asp:Label ID="lblErrori" runat="server" ForeColor="Red"></asp:Label><br />
        <asp:Button ID="btnCreaEvento" runat="server" Text="Crea evento" />
        <asp:Button ID="btnAnnullaC" runat="server" Text="Annulla" PostBackUrl="~/gestioneeventi.aspx" />
    </asp:Panel>
</asp:Content>
