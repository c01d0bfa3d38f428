using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// A class object with which to create dynamic data with set properties and properties types
    /// </summary>
    [DataContract]
    public class VeltaLiaDynamicClass
    {
        /// <summary>
        /// List of properties in this class
        /// </summary>
        [DataMember(Name = "Properties")]
        List<VeltaLiaDynamicPropertyDescription> mPropertyDescriptionList = new List<VeltaLiaDynamicPropertyDescription>();

        /// <summary>
        /// Returns a list of all the properties belonging to this class
        /// </summary>
        public IEnumerable<VeltaLiaDynamicPropertyDescription> Properties
        {
            get { return mPropertyDescriptionList.ToList(); }
        }

        /// <summary>
        /// Creates a property belonging to this class
        /// </summary>
        /// <param name="propertyName">The name of the property</param>
        /// <typeparam name="T">The data type of the property</typeparam>
        /// <returns>A description of the property</returns>
        public VeltaLiaDynamicPropertyDescription CreateProperty<T>(string propertyName)
        {
            if (!IsSupportedType(typeof(T)))
            {
                throw new Exception(string.Format("{0} is not a supported type",typeof(T).AssemblyQualifiedName));
            }

            VeltaLiaDynamicPropertyDescription prop = new VeltaLiaDynamicPropertyDescription() { Name = propertyName, TypeName = typeof(T).AssemblyQualifiedName };
            AddProperty(prop);

            return prop;
        }

        /// <summary>
        /// Adds an existing property description to this class
        /// </summary>
        /// <param name="propertyDescription">An existing property description</param>
        public void AddProperty(VeltaLiaDynamicPropertyDescription propertyDescription)
        {
            if (propertyDescription == null)
            {
                throw new ArgumentException(String.Format("Parameter \"{0}\" cannot be null", "propertyDescription"));
            }

            if (mPropertyDescriptionList.Any(p => string.Equals(p.Name, propertyDescription.Name, StringComparison.OrdinalIgnoreCase)))
            {
                throw new ArgumentException(String.Format("Property with name \"{0}\" already exists", propertyDescription.Name));
            }

            mPropertyDescriptionList.Add(propertyDescription);
        }

        /// <summary>
        /// Creates an instance of this class
        /// </summary>
        /// <returns>An instance of a dynamic object</returns>
        public VeltaLiaDynamicObject CreateInstance()
        {
            VeltaLiaDynamicObject newInstance = new VeltaLiaDynamicObject();
            foreach (VeltaLiaDynamicPropertyDescription propertyDescription in Properties)
            {
                VeltaLiaDynamicPropertyInstance propertyInstance = null;

                if (propertyDescription.DataType == typeof(int))
                {
                    propertyInstance = new VeltaLiaDynamicPropertyInstance<int>();
                }
                else if (propertyDescription.DataType == typeof(long))
                {
                    propertyInstance = new VeltaLiaDynamicPropertyInstance<long>();
                }
                else if (propertyDescription.DataType == typeof(double))
                {
                    propertyInstance = new VeltaLiaDynamicPropertyInstance<double>();
                }
                else if (propertyDescription.DataType == typeof(bool))
                {
                    propertyInstance = new VeltaLiaDynamicPropertyInstance<bool>();
                }
                else if (propertyDescription.DataType == typeof(DateTime))
                {
                    propertyInstance = new VeltaLiaDynamicPropertyInstance<DateTime>();
                }
                else
                {
                    propertyInstance = new VeltaLiaDynamicPropertyStringInstance();
                }
                propertyInstance.Name = propertyDescription.Name;

                newInstance.AddProperty(propertyInstance);
            }

            return newInstance;
        }

        public static bool IsSupportedType(Type dataType)
        {
            return (typeof(string) == dataType ||
                typeof(int) == dataType ||
                typeof(long) == dataType ||
                typeof(double) == dataType ||
                typeof(bool) == dataType ||
                typeof(DateTime) == dataType);
        }
    }
}
