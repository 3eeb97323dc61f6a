<%@ Page Language="C#" %>
<script runat="server">
    // The static connection's part, which a WebPartManager does where there is one: after the
    // postback events, before the consumer builds its children.
    void Page_LoadComplete(object sender, EventArgs e)
    {
        weather.GetMemberName(countries.ProvideMemberInfo());
    }
</script>
<html>
<body>
  <form id="form1" runat="server">
    <stub:WebPartZone ID="zone" runat="server">
      <weather:CountryList ID="countries" runat="server" Title="Countries" />
      <weather:WeatherCondition ID="weather" runat="server" Title="Weather" />
    </stub:WebPartZone>
    <asp:Button ID="submit" runat="server" Text="Submit" />
  </form>
</body>
</html>
