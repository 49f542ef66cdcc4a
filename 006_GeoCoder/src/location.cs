/*
 * Holds one geocoded result as public fields and also exposes them by position 0 to 8 through an
 * indexer. Callers can loop from 0 to count() and use get_FieldName for a label, reading each
 * field without naming it.
 */
using System;

namespace GeoCoder
{
    public class location
    {
        /// <summary>
        /// -1 stays when no Accuracy attribute was found, and GeoCodeAddress also uses it to mark a
        /// missing reply.
        /// </summary>
        public int accuracy = -1;
        public string country = "";
        public string adminArea = "";
        public string subAdminArea = "";
        public string localName = "";
        public string thoroughFare = "";
        public string postalCode = "";
        /// <summary>
        /// The float literal widens to exactly 0.0. A coordinate stays zero when the placemark had
        /// no coordinates element.
        /// </summary>
        public double latitude = 0.0f;
        public double longitude = 0.0f;

        /// <summary>
        /// Positions run accuracy, country, adminArea, subAdminArea, localName, thoroughFare,
        /// postalCode, latitude, longitude. The getter returns boxed values and gives null for any
        /// other index.
        /// </summary>
        public object this[int index]
        {
            get
            {
                switch (index)
                {
                    case 0:
                        return this.accuracy;
                    case 1:
                        return this.country;
                    case 2:
                        return this.adminArea;
                    case 3:
                        return this.subAdminArea;
                    case 4:
                        return this.localName;
                    case 5:
                        return this.thoroughFare;
                    case 6:
                        return this.postalCode;
                    case 7:
                        return this.latitude;
                    case 8:
                        return this.longitude;
                     default:
                         return null;
                }
            }
            // Each value is unboxed to the field's exact type, so a boxed int stored at index 7
            // throws InvalidCastException. An index outside 0 to 8 is ignored without error.
            set
            {
                switch (index)
                {
                    case 0:
                        this.accuracy = (Int32)value;
                        return;
                    case 1:
                        this.country = (string)value;
                        return;
                    case 2:
                        this.adminArea = (string)value;
                        return;
                    case 3:
                        this.subAdminArea = (string)value;
                        return;
                    case 4:
                        this.localName = (string)value;
                        return;
                    case 5:
                        this.thoroughFare = (string)value;
                        return;
                    case 6:
                        this.postalCode = (string)value;
                        return;
                    case 7:
                        this.latitude = (double)value;
                        return;
                    case 8:
                        this.longitude = (double)value;
                        return;
                }
            }
        }

        /// <summary>
        /// Must equal the number of indexer cases, 0 through 8.
        /// </summary>
        public int count()
        {
            return 9;
        }

        /// <summary>
        /// Labels follow indexer positions but differ from the field names at 3, 5, 7 and 8. For
        /// example, index 5 returns "street" for thoroughFare.
        /// </summary>
        public string get_FieldName(int index)
        {
            switch (index)
            {
                case 0:
                    return "accuracy";
                case 1:
                    return "country";
                case 2:
                    return "adminArea";
                case 3:
                    return "subAdmin";
                case 4:
                    return "localName";
                case 5:
                    return "street";
                case 6:
                    return "postalCode";
                case 7:
                    return "lat";
                case 8:
                    return "long";
                default:
                    return null;
            }
        }
    }
}
