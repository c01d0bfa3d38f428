/*
 * Data contracts for listing and fetching files. A list reply carries file items with their name,
 * size and name/value properties. A file reply carries the raw bytes, MIME type and name. Each
 * reply has an ErrorMessage field alongside its payload.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaFileListContract
    {
        [DataMember]
        public IEnumerable<VeltaLiaFileItem> FileList { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaFileItem
    {
        [DataMember]
        public int FileId { get; set; }
        [DataMember]
        public string FileName { get; set; } = string.Empty;
        [DataMember]
        public long FileSize { get; set; }
        [DataMember]
        public string FileSizeFormatted { get; set; } = string.Empty;
        [DataMember]
        public IEnumerable<VeltaLiaProperties> FileProperties { get; set; }

        /// <summary>
        /// Used to easily filter this item using the Project Item Filter on the PickList
        /// </summary>
        /// <param name="strTextToSearch"></param>
        /// <returns></returns>
        public bool ContainsText(string strTextToSearch)
        {
            // Does an ordinal, case-insensitive substring match on the file name or the formatted
            // size only; FileProperties are not searched. An empty search text matches every item,
            // since IndexOf returns 0 for it.
            if (this.FileName.IndexOf(strTextToSearch, System.StringComparison.OrdinalIgnoreCase) >= 0 ||
                this.FileSizeFormatted.IndexOf(strTextToSearch, System.StringComparison.OrdinalIgnoreCase) >= 0)
            {
                return true;
            }
            else
            {
                return false;
            }
        }
    }

    [DataContract]
    public class VeltaLiaFileData
    {
        /// <summary>
        /// Starts as an empty array rather than null, so a reply built on the sending side without
        /// content still has zero-length data.
        /// </summary>
        [DataMember]
        public byte[] Data { get; set; } = new byte[0];
        [DataMember]
        public string MimeType { get; set; } = string.Empty;
        [DataMember]
        public string FileName { get; set; } = string.Empty;
        [DataMember]
        public string ErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaProperties
    {
        [DataMember]
        public string PropertyName { get; set; } = string.Empty;
        [DataMember]
        public string PropertyValue { get; set; } = string.Empty;
    }
}
