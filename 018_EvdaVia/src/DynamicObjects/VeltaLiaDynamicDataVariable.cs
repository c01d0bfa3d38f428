using System;
using System.Linq;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// This class is used to keep track of multiple data values from an Object "Class"
    /// </summary>
    [DataContract]
    public class VeltaLiaDynamicDataVariable
    {
        /// <summary>
        /// The Class that defines the object that this data is stored in
        /// </summary>
        [DataMember(Name = "SwClass")]
        VeltaLiaDynamicClass mClass;

        /// <summary>
        /// The properties associated to the class object and its related data
        /// </summary>
        [DataMember(Name = "Data")]
        VeltaLiaDynamicObject mData;

        /// <summary>
        /// The Class assocated with the current data
        /// </summary>
        public VeltaLiaDynamicClass SwClass
        {
            get { return mClass; }
        }

        /// <summary>
        /// The dynamic object containing the data for a customer record
        /// </summary>
        public VeltaLiaDynamicObject Data
        {
            get { return mData; }
        }

        /// <summary>
        /// Gets the property value using the field/property name
        /// </summary>
        /// <param name="fieldName"></param>
        /// <returns></returns>
        public object this[string fieldName]
        {
            get { return Data[fieldName]; }
            set { Data[fieldName] = value; }
        }

        public VeltaLiaDynamicDataVariable(VeltaLiaDynamicClass dynamicClass)
        {
            string strError = string.Empty;
            mClass = dynamicClass;
            mData = dynamicClass.CreateInstance();
            if (!string.IsNullOrEmpty(strError))
            {
                throw new Exception(string.Format("{0}.ctor: {1}", "VeltaLiaDynamicDataVariable", strError));
            }
        }
    }
}
