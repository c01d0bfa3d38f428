/*
 * General service reply made of a list of dynamic object collections, one optional dynamic data
 * variable and an error record. A newly built result has an empty collection list and an error
 * whose ErrorType is NoError, the enum's 0 value, because that property has no initializer.
 */
using EvdaVia.DynamicObjects;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaMobileServiceError
    {
        [DataMember]
        public ErrorType ErrorType { get; set; }
        [DataMember]
        public string UserFriendlyMessage { get; set; } = string.Empty;
        [DataMember]
        public string DetailedErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaMobileServiceResult
    {
        [DataMember]
        public List<VeltaLiaDynamicObjectCollection> DataCollections { get; set; } = new List<VeltaLiaDynamicObjectCollection>();
        [DataMember]
        public VeltaLiaDynamicDataVariable AncillaryData { get; set; }
        [DataMember]
        public VeltaLiaMobileServiceError ResultError { get; set; } = new VeltaLiaMobileServiceError();
    }
}
