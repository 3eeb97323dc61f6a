/*
 * Shows a weather caption and image for the country received from a connected provider part.
 * GetMemberName stores the provider's CountryID, which CreateChildControls writes into the
 * caption.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace CountryWeather
{
    public class WeatherCondition : WebPart
    {
        private string sCountry;
        private Image imgWeather;

        [ConnectionConsumer("CountryID", "CountryID")]
        public void GetMemberName(ICountryWeather countryInfo)
        {
            // With no connected provider, sCountry stays null and the caption shows an empty
            // country name.
            if (countryInfo != null)
            {
                sCountry = countryInfo.CountryID;
            }
        }

        protected override void CreateChildControls()
        {
            imgWeather = new Image();
            imgWeather.ImageUrl = "~/Images/weather.gif";
            this.Controls.Add(new LiteralControl("Weather condition in "
                         + sCountry + ":</br>"));
            this.Controls.Add(imgWeather);
        }
    }
}
