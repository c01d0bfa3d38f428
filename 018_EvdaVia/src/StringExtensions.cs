/*
 * Converts strings to byte arrays, either as UTF-16 through Encoding.Unicode or through a
 * StreamWriter, whose default encoding is UTF-8 without a byte order mark.
 */
using System.Text;

namespace EvdaVia
{
    public static class StringExtensions
    {
        public static byte[] ToByteArray(this string value)
        {
            var result = new byte[0];

            using (var ms = new System.IO.MemoryStream())
            using (var writer = new System.IO.StreamWriter(ms))
            {
                writer.Write(value);
                writer.Flush();
                // Rewinds the stream so Read starts at the first written byte rather than at the
                // end.
                ms.Position = 0;

                result = new byte[ms.Length];
                ms.Read(result, 0, (int)ms.Length);
            }
            return result;
        }

		public static byte[] GetUnicodeBytes(this string value)
		{
			return Encoding.Unicode.GetBytes(value);
		}
		public static byte[] GetASCIIBytes(this string value)
		{
			// Returns UTF-8 bytes, so plain ASCII input gives identical bytes while other
			// characters take several bytes.
			return value.ToByteArray();
		}
	}
}
