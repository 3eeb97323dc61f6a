<%@ Page Language="C#" %>
<html>
<body>
  <form id="form1" runat="server">
    <footer:Footer ID="footer" runat="server" Text="Served by the example site" />
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
