using System;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// A description of a property in a dynamic object
    /// </summary>
    [DataContract]
    public class VeltaLiaDynamicPropertyDescription
    {
        /// <summary>
        /// The name of the property
        /// </summary>
        [DataMember]
        public string Name { get; set; } = string.Empty;

        /// <summary>
        /// The assembly qualified name of the property data type
        /// </summary>
        [DataMember]
        public string TypeName { get; set; } = string.Empty;

        /// <summary>
        /// The type of this property
        /// </summary>
        public Type DataType { get { return Type.GetType(TypeName); } }
    }
}
