<%@ Control AutoEventWireup="false" Inherits="GenericPopup" %>
<style>
    .popup { position: fixed; top: 0; left: 0; right: 0; bottom: 0; background: rgba(0, 0, 0, 0.4); }
    .popup-box { background: #fff; margin: 10% auto; padding: 1em; border: 2px solid #900; }
    .Width1 .popup-box { width: 420px; }
    .popup-icon { display: inline-block; width: 32px; height: 32px; background: #eee; float: left; margin-right: 0.5em; }
</style>
<asp:UpdatePanel ID="upPopup" runat="server">
    <ContentTemplate>
        <asp:Panel ID="pnlPopup" runat="server" Visible="false" EnableViewState="false">
            <div class="popup-box">
                <span class="popup-icon"></span>
                <h3><asp:Literal ID="litTitle" runat="server" /></h3>
                <div class="popup-message"><asp:Literal ID="litMessage" runat="server" /></div>
                <input id="btnClose" runat="server" type="button" onclick="this.parentNode.parentNode.style.display='none';" />
            </div>
        </asp:Panel>
    </ContentTemplate>
</asp:UpdatePanel>
