/*
 * Geocodes a free-text address through Google's XML geocoding web service and turns each returned
 * placemark into a location object. The constructor reads an API key from a google.key file beside
 * the assembly, SetAddress stores the encoded address, and GeoCodeAddress builds the request URL
 * from both. It fetches the reply through ContactGoogle and either returns a failure marker or
 * hands the document to XmlToLocal. XmlToLocal walks each placemark recursively with
 * KeyWordFinder, which fills in the fields whose element names it recognises. SetAddress has to be
 * called before GeoCodeAddress, because the address field is only set there.
 */
using System;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Reflection;

namespace GeoCoder
{
    class GoogleGeoCode
    {
        /// <summary>
        /// Assembly path with "GeoCoder.dll" cut out, which leaves the folder and its trailing
        /// separator so that a file name can be appended directly.
        /// </summary>
        private readonly string keyPath;
        /// <summary>
        /// Stays null when there is no key file, and concatenating null adds nothing, so the
        /// request then carries an empty key parameter.
        /// </summary>
        private readonly string apiKey;
        /// <summary>
        /// Holds the already URL-encoded address and is written only by SetAddress.
        /// </summary>
        private string address;

        public GoogleGeoCode()
        {
            keyPath = Assembly.GetAssembly(GetType()).Location.Replace("GeoCoder.dll", string.Empty);
            // A missing key file is not treated as an error; the instance simply has no key.
            if (!File.Exists(keyPath + "google.key")) return;
            using (var sr = new StreamReader(keyPath + "google.key"))
            {
                // Only the first line is used as the key, and an empty file leaves the key null.
                apiKey = sr.ReadLine();
                sr.Close();
            }
        }

        /// <summary>
        /// On success, returns one location per placemark. On failure, returns a single location
        /// that has only its accuracy set.
        /// </summary>
        public location[] GeoCodeAddress()
        {
            const string myGeoCodeUrl = "http://maps.google.com/maps/geo?q=";
            string myRequestUrl = myGeoCodeUrl + address + "&output=xml&key=" + apiKey;
            XmlDocument xmlCoordResult = ContactGoogle(myRequestUrl);
            // No reply or unparsable XML is reported as accuracy -1.
            if (xmlCoordResult == null) return new[] { new location() { accuracy = -1 } };
            var result = Convert.ToInt32(xmlCoordResult.GetElementsByTagName("code")[0].InnerText);
            // Any status above 200 is passed back in accuracy, so status 602 gives accuracy 602. A
            // status of 200 or below goes on to parsing.
            return result > 200 ? new[] { new location() { accuracy = result } } : XmlToLocal(xmlCoordResult);
        }

        /// <summary>
        /// Commas are dropped, spaces become '+' and other characters that a query string can't
        /// hold are escaped as UTF-8, so "1 Main St, Town" is sent as "1+Main+St+Town" and "A &amp; B"
        /// as "A+%26+B".
        /// </summary>
        public void SetAddress(string myAddress)
        {
            //set the address, noromalise it first
            address = WebUtility.UrlEncode(myAddress.Replace(",", string.Empty));
        }

        //create the webrequest, pull back the xml respons, add to xmlDocument and return it
        private static XmlDocument ContactGoogle(string webSiteString)
        {
            // Any exception is turned into a null result and so becomes accuracy -1 in
            // GeoCodeAddress. This includes the WebException that GetResponse raises for an HTTP
            // error status, a network failure, or an XmlException from Load.
            try
            {
                var myWeb = WebRequest.Create(webSiteString);
                using (var resp = (HttpWebResponse)myWeb.GetResponse())
                {
                    var webXml = new XmlDocument();
                    if (resp == null) return null;
                    using (var myStream = resp.GetResponseStream())
                    {
                        if (myStream == null) return null;
                        // The reply is decoded as UTF-8, the encoding its XML declares.
                        using (var sr = new StreamReader(myStream, System.Text.Encoding.UTF8))
                        {
                            webXml.Load(sr);
                            sr.Close();
                        }
                        myStream.Close();
                        resp.Close();
                        return webXml;
                    }
                }
            }
            catch
            {
                return null;
            }
        }

        //continually run through the xml till we find values that we need
        private void KeyWordFinder(ref location local, XmlNode myNode)
        {
            // The Accuracy attribute is read on every node visited, so if several carry it, the
            // last one in document order wins.
            if (myNode.Attributes != null)
            {
                foreach (var myAttrib in myNode.Attributes.Cast<XmlAttribute>().Where(myAttrib => myAttrib.Name == "Accuracy"))
                {
                    local.accuracy = Convert.ToInt32(myAttrib.InnerText);
                }
            }

            //run down the nodes and get the values
            switch (myNode.Name)
            {
                case "CountryNameCode":
                    local.country = myNode.InnerText;
                    break;
                case "AdministrativeAreaName":
                    local.adminArea = myNode.InnerText;
                    break;
                case "SubAdministrativeAreaName":
                    local.subAdminArea = myNode.InnerText;
                    break;
                case "LocalityName":
                    local.localName = myNode.InnerText;
                    break;
                case "ThoroughfareName":
                    local.thoroughFare = myNode.InnerText;
                    break;
                case "PostalCodeNumber":
                    local.postalCode = myNode.InnerText;
                    break;
                // The text is longitude, latitude and a third value separated by commas, so
                // "-0.12,51.5,0" gives longitude -0.12 and latitude 51.5. It needs at least two
                // commas, otherwise Substring(0, -1) throws.
                case "coordinates":
                    var myLatLon = myNode.InnerText;
                    // The numbers have a dot for the decimal point whatever the current culture.
                    local.longitude = Convert.ToDouble(myLatLon.Substring(0, myLatLon.IndexOf(",")), System.Globalization.CultureInfo.InvariantCulture);
                    myLatLon = myLatLon.Substring(myLatLon.IndexOf(",") + 1);
                    local.latitude = Convert.ToDouble(myLatLon.Substring(0, myLatLon.IndexOf(",")), System.Globalization.CultureInfo.InvariantCulture);
                    break;
                default:
                    // The walk only descends into nodes whose names matched no case above, so
                    // children of a recognised element are never searched.
                    if (myNode.HasChildNodes)
                    {
                        foreach (XmlNode myChild in myNode.ChildNodes)
                        {
                            KeyWordFinder(ref local, myChild);
                        }
                    }
                    break;
            }
        }

        //validate that we recieved a success message from Google
        private bool ValidateReply(string serviceReply)
        {
            switch (serviceReply)
            {
                case "200":
                    return true;
                case "400":
                    MessageBox.Show("A directions request could not be successfully parsed.", "Error Geocoding Address");
                    return false;
                case "500":
                    MessageBox.Show("A geocoding or directions request could not be successfully processed, yet the exact reason for the failure is not known.", "Error Geocoding Address");
                    return false;
                case "601":
                    MessageBox.Show("No address was entered to be geocoded.", "Error Geocoding Address");
                    return false;
                case "602":
                    MessageBox.Show("No address was entered to be geocoded.", "Error Geocoding Address");
                    return false;
            }
            return false;
        }

        //convert the return document to an array of loacations
        private location[] XmlToLocal(XmlDocument coordXml)
        {
            // Placemark elements are found at any depth. If there are none, the result is an empty
            // array even though the status was 200.
            var myList = coordXml.GetElementsByTagName("Placemark");
            var myLocations = new location[myList.Count];
            for (var i = 0; i < myList.Count; i++)
            {
                myLocations[i] = new location();
                // The array slot is passed by reference, and KeyWordFinder fills its fields in
                // place.
                KeyWordFinder(ref myLocations[i], myList[i]);
            }
            return myLocations;
        }
    }
}
