/*
 * Contract through which a provider part shares a selected country ID.
 */
using System.Web;

namespace CountryWeather
{
    public interface ICountryWeather
    {
        string CountryID
        {
            set;
            get;
        }
    }
}
