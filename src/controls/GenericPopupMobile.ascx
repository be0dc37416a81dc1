<%@ Control Language="C#" AutoEventWireup="false" Inherits="GenericPopupMobile" %>
<asp:UpdatePanel ID="upPopup" runat="server">
    <ContentTemplate>
        <asp:Panel ID="pnlPopup" runat="server" Visible="false" EnableViewState="false">
            <h2><asp:Label ID="lblTitle" runat="server" /></h2>
            <div><asp:Literal ID="litMessage" runat="server" /></div>
            <input type="button" id="btnPopupOK" runat="server" onclick="this.parentNode.style.display='none';" />
        </asp:Panel>
    </ContentTemplate>
</asp:UpdatePanel>
