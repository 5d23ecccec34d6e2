<%@ Control Inherits="Controls_ValidateAddressPopup" %>
<asp:Panel ID="pnlAddress" runat="server" Visible="false" style="position:fixed;top:30%;left:50%;transform:translateX(-50%);background:#fff;border:2px solid #888;padding:1em">
    <h3>Please choose your address</h3>
    <p>You entered: <asp:Literal ID="litEntered" runat="server" Mode="Encode" /></p>
    <asp:Button ID="btnEntered" runat="server" Text="Use the address I entered" CausesValidation="false" />
    <p>The postal service suggests: <asp:Literal ID="litVerified" runat="server" Mode="Encode" /></p>
    <asp:Button ID="btnVerified" runat="server" Text="Use the suggested address" CausesValidation="false" />
    <p><asp:Button ID="btnClose" runat="server" Text="Close" CausesValidation="false" /></p>
</asp:Panel>
