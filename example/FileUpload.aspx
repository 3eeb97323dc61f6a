<%@ Page Language="C#" %>
<script runat="server">
    void Page_Load(object sender, EventArgs e)
    {
        // SaveFolder is not kept in view state: it is set on every request.
        upload.SaveFolder = Server.MapPath("~/Uploads");
    }

    void Page_PreRender(object sender, EventArgs e)
    {
        if (upload.FilePost != null)
            posted.Text = "Posted: " + upload.FilePost.FileName + ", " + upload.FilePost.ContentLength + " bytes";
    }
</script>
<html>
<body>
  <form id="form1" runat="server">
    <upload:FileUploadEx ID="upload" runat="server" IsImage="true" MinWidth="10" ValidationGroup="photos" />
    <asp:Label ID="posted" runat="server" />
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
