<%@ Page Language="C#" %>
<html>
<body>
  <h1>Example pages</h1>
  <ul>
    <li><a href="Controles.aspx">Controles</a>: every control of 001_Controles but TextBoxToolTip</li>
    <li><a href="TextBoxToolTip.aspx">TextBoxToolTip</a></li>
    <li><a href="GenderPicker.aspx">GenderPicker</a></li>
    <li><a href="CountryWeather.aspx">CountryList and WeatherCondition</a></li>
    <li><a href="FileUpload.aspx">FileUploadEx</a></li>
    <li><a href="Footer.aspx">Footer</a></li>
  </ul>
</body>
</html>
