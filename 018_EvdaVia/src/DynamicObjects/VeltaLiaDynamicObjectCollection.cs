using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// A generic collection of dynamic objects. Used to define a collection of objects that can have multiple classes.
    /// </summary>
    [DataContract]
    public class VeltaLiaDynamicObjectCollection : IEnumerable<VeltaLiaDynamicObject>
    {
       /// <summary>
       /// Name of this collection
       /// </summary>
        [DataMember]
        public string Name { get; set; } = string.Empty;

        /// <summary>
        /// Class definition of the collection's data
        /// </summary>
        [DataMember]
        public VeltaLiaDynamicClass SwClass { get; set; }

        /// <summary>
        /// A generic collection of dynamic objects
        /// </summary>
        [DataMember]
        public List<VeltaLiaDynamicObject> Data = new List<VeltaLiaDynamicObject>();

        public IEnumerator<VeltaLiaDynamicObject> GetEnumerator()
        {
            return Data.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
