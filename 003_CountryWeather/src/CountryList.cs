/*
 * Shows a drop-down of countries in a Web Part and shares the chosen one with connected Web Parts.
 * Choosing an entry posts the page back, and the change handler copies that item's value into
 * CountryID. The connection provider then hands this object out as ICountryWeather, so a consumer
 * reads the same property.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace CountryWeather
{
    public class CountryList : WebPart, ICountryWeather
    {
        private DropDownList cboCountries;
        private string sCountry;

        protected override void CreateChildControls()
        {
            // Instantiate and embed a drop-down box
            cboCountries = new DropDownList();
            // Items are added with text only, so each value equals its text: choosing "Spain" sets
            // CountryID to "Spain". The prompt at index 0 is a real entry and yields its own text.
            cboCountries.Items.Add("--- Pick a country! ---");
            cboCountries.Items.Add("Greece");
            cboCountries.Items.Add("Turkey");
            cboCountries.Items.Add("Spain");
            cboCountries.Items.Add("Portugal");
            cboCountries.AutoPostBack = true;
            cboCountries.SelectedIndexChanged +=
                      new EventHandler(cboCountries_SelectedIndexChanged);
            this.Controls.Add(cboCountries);
            // Optional static text for the Web Part body
            this.Controls.Add(new LiteralControl("Select a country from the " +
                      "list to view the weather conditions<br/>" +
                      "<hr/><br/>"));
        }

        protected void cboCountries_SelectedIndexChanged(object sender,
                                                         EventArgs e)
        {
            CountryID = cboCountries.SelectedValue;
        }
        [ConnectionProvider("CountryID", "CountryID")]
        public ICountryWeather ProvideMemberInfo()
        {
            // The part itself implements ICountryWeather, so consumers read CountryID straight
            // from this instance.
            return this;
        }

        public string CountryID
        {
            get { return sCountry; }
            set { sCountry = value; }
        }
    }
}
