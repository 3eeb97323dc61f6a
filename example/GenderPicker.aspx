<%@ Page Language="C#" %>
<script runat="server">
    void Page_PreRender(object sender, EventArgs e)
    {
        picked.Text = gender.SelectedValue;
    }
</script>
<html>
<body>
  <form id="form1" runat="server">
    <gender:GenderPicker ID="gender" runat="server" />
    <asp:Button ID="submit" runat="server" Text="Submit" />
    <p>Picked: <asp:Label ID="picked" runat="server" /></p>
  </form>
</body>
</html>
