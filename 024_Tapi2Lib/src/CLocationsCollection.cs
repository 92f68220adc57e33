/*
 * Holds the Location objects that CLocations builds and lets callers enumerate, count or copy
 * them. LocationCollection wraps an ArrayList and allows duplicates. Remove and Contains match by
 * reference, because Location does not override Equals. Location exposes read-only properties over
 * internal fields that CLocations assigns directly, so code outside the assembly cannot change a
 * Location's values.
 */
using System;
using System.Collections;

namespace Tapi2Lib
{
    public sealed class LocationCollection:IEnumerable   
    {
        private ArrayList locations;
        
        internal LocationCollection()
        {
            locations = new ArrayList();
        }

        /// <summary>
        /// numberLocations only presets the capacity; Count stays 0 until Add is called.
        /// </summary>
        internal LocationCollection(int numberLocations)
        {
            locations = new ArrayList(numberLocations);
        }


        public System.Collections.IEnumerator GetEnumerator()
        {
            return locations.GetEnumerator();
        }

        public void Add(Location location)
        {
            locations.Add(location);
        }

        public int  Count
        {
            get{return locations.Count ;}
        }
        public void Clear()
        {
            locations.Clear();
        }
        /// <summary>
        /// Removes only the first reference-equal match, and does nothing if the location is
        /// absent.
        /// </summary>
        public void Remove(Location location)
        {
            
            locations.Remove(location);

        }
        public bool Contains(Location location)
        {
            return locations.Contains(location);
        }

       

        /// <summary>
        /// Returns a new typed array, so changes to that array do not affect the collection.
        /// </summary>
        public Location[] ToArray()
        {
            return (Location[])locations.ToArray(typeof(Location));
        }
  

    }



    public class Location
    {
        internal    int                         permanentID;
        internal    string                      name;
        internal    int                         countryCode;
        internal    string                      cityCode;
        internal    int                         preferredCardID;
        internal    string                      localAccessCode;
        internal    string                      longDistanceAccessCode;
        internal    string                      tollPrefixList;
        internal    int                         countryID;
        internal    int                         options;
        internal    string                      cancelCallWaiting;

        public int PermanentID
        {
            get{ return permanentID ;}
        }
        public string Name
        {
            get { return name ;}
        }
        public int CountryCode
        {
            get{return countryCode ;}
        }
        public string CityCode
        {
            get{ return cityCode ;}
        }
        public int PreferredCardID
        {
            get{return preferredCardID ;}
        }
        public string LocalAccessCode
        {
            get{return localAccessCode ;}
        }
        public string LongDistanceAccessCode
        {
            get{return longDistanceAccessCode ;}
        }
        public string TollPrefixList
        {
            get{return tollPrefixList ;}
        }
        public int CountryID
        {
            get{ return countryID ;}
        }
        public int Options
        {
            get{return options ;}
        }
        public string CancelCallWaiting
        {
            get{ return cancelCallWaiting ;}
        }

        /// <summary>
        /// Used when a Location is shown as text; returns null if name was never set.
        /// </summary>
        public override string ToString()
        {
            return name;
        }
        /// <summary>
        /// Builds one line per field. name is dereferenced through ToString, so it must be non-null
        /// here, while the other strings print as empty when null because string concatenation
        /// treats null as empty.
        /// </summary>
        public string GetInfoString()
        {
            System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
            strBuilder.Append("PermanentID = " + permanentID.ToString() + System.Environment.NewLine);
            
            strBuilder.Append("Name = " + name.ToString() + System.Environment.NewLine);
            strBuilder.Append("Country Code = " + countryCode + System.Environment.NewLine);
            strBuilder.Append("City Code = " + cityCode + System.Environment.NewLine);
            strBuilder.Append("Preferred Card ID = " + preferredCardID + 
                System.Environment.NewLine);
            
            strBuilder.Append("Local Access Code = " + localAccessCode + 
                System.Environment.NewLine);
            strBuilder.Append("Long Distance Access Code = " + longDistanceAccessCode + 
                System.Environment.NewLine);
            strBuilder.Append("Toll Prefix List = " + tollPrefixList + 
                System.Environment.NewLine);

            strBuilder.Append("Country ID = " + countryID + 
                System.Environment.NewLine);
            strBuilder.Append("Options = " + options + 
                System.Environment.NewLine);
            strBuilder.Append("Cancel Call Waiting = " + cancelCallWaiting + 
                System.Environment.NewLine);
            return strBuilder.ToString();
        }
    }
}
