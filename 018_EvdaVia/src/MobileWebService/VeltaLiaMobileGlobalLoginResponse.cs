/*
 * Reply to a global login, carrying the authorization flag, the user id, a service address, remote
 * login database names and an error message.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Cryptography;
 
namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaMobileGlobalLoginResponse
    {
        [DataMember]
        public bool IsAuthorized { get; set; }
        [DataMember]
        public int UserID { get; set; }
        [DataMember]
        public string WebServiceAddress { get; set; }
        [DataMember]
        public List<string> RemoteLoginDBs { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; }

        /// <summary>
        /// These defaults apply only when the object is constructed. DataContractSerializer does
        /// not run constructors, so members absent from the data deserialize as null or 0.
        /// </summary>
        public VeltaLiaMobileGlobalLoginResponse()
        {
            this.IsAuthorized = false;
            this.UserID = -1;
            this.WebServiceAddress = string.Empty; 
            this.RemoteLoginDBs = new List<string>();
            this.ErrorMessage = string.Empty;
        }
    }
}
