<%@ Page Language="C#" %>
<script runat="server">
    void Page_Load(object sender, EventArgs e)
    {
        // SaveFolder is not kept in view state: it is set on every request.
        upload.SaveFolder = Server.MapPath("~/Uploads");
    }
</script>
<html>
<body>
  <form id="form1" runat="server">
    <upload:FileUploadEx ID="upload" runat="server" IsImage="true" MinWidth="10" />
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
