<%@ Control Inherits="GenericPopup" %>
<asp:Panel ID="pnlPopup" runat="server" Visible="false" EnableViewState="false" style="position:fixed;top:30%;left:50%;transform:translateX(-50%);background:#fff;border:2px solid #888;padding:1em">
    <h3><asp:Literal ID="litTitle" runat="server" Mode="Encode" /></h3>
    <p><asp:Literal ID="litMessage" runat="server" Mode="Encode" /></p>
    <input type="button" id="btnPopup" runat="server" onclick="this.parentNode.style.display='none'" />
</asp:Panel>
