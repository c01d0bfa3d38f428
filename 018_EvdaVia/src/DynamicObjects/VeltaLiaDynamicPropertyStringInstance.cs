using System;

namespace EvdaVia.DynamicObjects
{
    /// <summary>
    /// Custom property instance handling strings, i.e. null value support
    /// </summary>
    public class VeltaLiaDynamicPropertyStringInstance : VeltaLiaDynamicPropertyInstance<String>
    {
        public override void SetValue(object value)
        {
            if (value == null)
            {
                Value = string.Empty;
                return;
            }

            Value = value.ToString();
        }
    }
}
