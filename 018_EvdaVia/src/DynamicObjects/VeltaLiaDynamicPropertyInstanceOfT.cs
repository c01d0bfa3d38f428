using System;
using System.Runtime.Serialization;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// Generic implementation of a dynamic property instance
    /// </summary>
    /// <typeparam name="T">The type of the value the instance will hold</typeparam>
    public class VeltaLiaDynamicPropertyInstance<T> : VeltaLiaDynamicPropertyInstance
    {
        [DataMember]
        public T Value { get; set; }

        public override void SetValue(object value)
        {
            try
            {
                Value = (T)value;
            }
            catch (Exception) when (value == null)
            {
                Value = default(T);
            }
        }

        public override object GetValue()
        {
            return Value;
        }
    }
}
