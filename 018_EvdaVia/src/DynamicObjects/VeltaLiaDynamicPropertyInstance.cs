using System;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// The base class for an instance of a dynamic property. This base class isn't useful on its own (can't instantiate), it's
    /// intended for use in the creation of custom property instance.
    /// </summary>
    [KnownType(typeof(VeltaLiaDynamicPropertyStringInstance))]
    [KnownType(typeof(VeltaLiaDynamicPropertyInstance<int>))]
    [KnownType(typeof(VeltaLiaDynamicPropertyInstance<long>))]
    [KnownType(typeof(VeltaLiaDynamicPropertyInstance<double>))]
    [KnownType(typeof(VeltaLiaDynamicPropertyInstance<bool>))]
    [KnownType(typeof(VeltaLiaDynamicPropertyInstance<DateTime>))]
    [DataContract]
    public abstract class VeltaLiaDynamicPropertyInstance
    {
        /// <summary>
        /// The name of the property
        /// </summary>
        [DataMember]
        public string Name { get; set; }

        /// <summary>
        /// Sets the value of the property (with type checking). In this method the implementor should be aware of additinal
        /// checks required on the value of the property before assigning.
        /// </summary>
        /// <param name="value">The value to be assigned</param>
        public abstract void SetValue(object value);

        /// <summary>
        /// Retrieves the value assigned to this type
        /// </summary>
        /// <returns>The value assigned or a null reference</returns>
        public abstract object GetValue();
    }
}
