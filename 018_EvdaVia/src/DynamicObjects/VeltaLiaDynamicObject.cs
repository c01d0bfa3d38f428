/*
 * Holds a named set of typed property instances that together form one record. Names are matched
 * without regard to case, both when adding and when reading or writing through the indexer, so
 * "Total" and "total" count as the same property. Reads return the instance's GetValue, and writes
 * pass the raw object to its SetValue, which leaves any conversion to that instance; the string
 * instance, for example, stores null as an empty string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// An object with with a list of variable properties
    /// </summary>
    [DataContract]
    public class VeltaLiaDynamicObject
    {
        /// <summary>
        /// Property instances that make up the dynamic object
        /// </summary>
        [DataMember(Name = "Properties")]
        List<VeltaLiaDynamicPropertyInstance> mPropertyInstanceList = new List<VeltaLiaDynamicPropertyInstance>();

        /// <summary>
        /// All the instanstiated properties
        /// </summary>
        public IEnumerable<VeltaLiaDynamicPropertyInstance> Properties
        {
            // Returns a fresh list copy, so callers can enumerate or hold it but cannot add or
            // remove the object's properties through it.
            get { return mPropertyInstanceList.ToList(); }
        }

        /// <summary>
        /// An unknown name throws on both get and set; it never returns null and never adds a new
        /// property.
        /// </summary>
        public object this[string propertyName]
        {
            get
            {
                VeltaLiaDynamicPropertyInstance prop = GetPropertyInstance(propertyName);
                if (prop == null)
                {
                    ThrowMissingPropertyException(propertyName);
                }

                if (prop == null)
                {
                    return null;
                }
                return prop.GetValue();
            }

            set
            {
                VeltaLiaDynamicPropertyInstance prop = GetPropertyInstance(propertyName);
                if (prop == null)
                {
                    ThrowMissingPropertyException(propertyName);
                }

                if (prop == null)
                {
                    return;
                }

                prop.SetValue(value);
            }
        }

        private VeltaLiaDynamicPropertyInstance GetPropertyInstance(string propertyName)
        {
            return mPropertyInstanceList.FirstOrDefault(p => string.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase));
        }

        private static void ThrowMissingPropertyException(string propertyName)
        {
            throw new Exception(string.Format("Property with name \"{0}\" could not be found", propertyName));
        }

        /// <summary>
        /// Rejects a second property whose name differs from an existing one only in case.
        /// </summary>
        public void AddProperty(VeltaLiaDynamicPropertyInstance prop)
        {
            if (GetPropertyInstance(prop.Name) != null)
            {
                throw new ArgumentException(String.Format("Property with name \"{0}\" already exists", prop.Name));
            }

            mPropertyInstanceList.Add(prop);
        }
    }
}
