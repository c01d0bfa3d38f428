/*
 * Decodes a byte array as UTF-16 little-endian text through an extension method.
 */
using System.Text;

namespace EvdaVia
{
    public static class ArrayExtensions
    {
        public static string GetString(this byte[] value)
        {
            return Encoding.Unicode.GetString(value, 0, value.Length);
        }
    }
}
