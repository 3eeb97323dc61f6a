<%@ Page Language="C#" %>
<script runat="server">
    void Page_Load(object sender, EventArgs e)
    {
        // Mono's page parser keeps width and height in markup as plain attributes.
        grid.width = "250px";
        grid.height = "80px";
        if (!IsPostBack)
        {
            System.Data.DataTable rows = new System.Data.DataTable();
            rows.Columns.Add("Country");
            rows.Columns.Add("Capital");
            rows.Rows.Add("Greece", "Athens");
            rows.Rows.Add("Spain", "Madrid");
            rows.Rows.Add("Portugal", "Lisbon");
            grid.DataSource = rows;
            grid.DataBind();
        }
    }
</script>
<html>
<body>
  <form id="form1" runat="server">
    <ctl:CalculoEdad ID="age" runat="server" />
    <ctl:ConfirmButton ID="confirm" runat="server" Text="Delete" getconfirmation="Delete this record?" />
    <ctl:GridDesPlazable ID="grid" runat="server" />
    <ctl:HyperLinkHtmlToolTip ID="link" runat="server" NavigateUrl="~/Default.aspx" Text="Home" ToolTipHtmlText="<b>Back</b> to the list of pages" />
    <ctl:NumericTextBox ID="numeric" runat="server" IncluirValidacion="true" Decimales="2" />
    <ctl:QuickTimePlayer ID="quicktime" runat="server" MOVFile="~/media/sample.mov" />
    <ctl:RealMediaPlayer ID="realmedia" runat="server" videourl="media/sample.rm" />
    <ctl:YoutubePlayer ID="youtube" runat="server" MovieURL="sample" />
    <ctl:TextBoxCapital ID="capital" runat="server" EstiloLetra="Mayuscula" />
    <p>
      <ctl:TextBoxDaysofWeek ID="daysofweek" runat="server" MensajeError="Not a day of the week" /><br />
      <ctl:TextBoxEmail ID="email" runat="server" MensajeError="Not an email address" /><br />
      <ctl:TextBoxFolderName ID="foldername" runat="server" MensajeError="Not a folder name" /><br />
      <ctl:TextBoxHora ID="hora" runat="server" MensajeError="Not an hour" /><br />
      <ctl:TextBoxISBN ID="isbn" runat="server" MensajeError="Not an ISBN" /><br />
      <ctl:TextBoxIntNumber ID="intnumber" runat="server" MensajeError="Not an international number" /><br />
      <ctl:TextBoxIpAddress ID="ipaddress" runat="server" MensajeError="Not an IP address" /><br />
      <ctl:TextBoxLimitDigits ID="limitdigits" runat="server" MensajeError="Not a number of up to five digits" /><br />
      <ctl:TextBoxMD5Hash ID="md5hash" runat="server" MensajeError="Not an MD5 hash" /><br />
      <ctl:TextBoxMSProductKeyCheck ID="productkey" runat="server" MensajeError="Not a product key" /><br />
      <ctl:TextBoxMacAddress ID="macaddress" runat="server" MensajeError="Not a MAC address" /><br />
      <ctl:TextBoxPasswordValidator ID="password" runat="server" MensajeError="Not a valid password" /><br />
      <ctl:TextBoxValidTime ID="validtime" runat="server" MensajeError="Not a time" /><br />
      <ctl:TextBox_ItalianFiscalCode ID="fiscalcode" runat="server" MensajeError="Not an Italian fiscal code" /><br />
      <ctl:TextboxCreditCardNumber ID="creditcard" runat="server" MensajeError="Not a credit card number" />
    </p>
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
