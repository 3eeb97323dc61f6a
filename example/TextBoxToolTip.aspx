<%@ Page Language="C#" %>
<html>
<body>
  <form id="form1" runat="server">
    <ctl:TextBoxToolTip ID="tip" runat="server" ToolTipHtmlText="<i>Your</i> name" />
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
