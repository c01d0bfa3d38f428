/*
 * Describes a project as two node trees, a project tree and a network tree, with each node holding
 * its counts and child nodes.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaProjectGraphContract
    {
        [DataMember]
        public VeltaLiaProjectGraphNodeContract ProjectTreeRoot { get; set; }
        [DataMember]
        public VeltaLiaProjectGraphNodeContract NetworkTreeRoot { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaProjectGraphNodeContract
    {
        [DataMember]
        public int Qtnid { get; set; }
        /// <summary>
        /// Unlike ImageFileName, this has no initializer and defaults to null.
        /// </summary>
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public string ImageFileName { get; set; } = string.Empty;
        [DataMember]
        public int FileCount { get; set; }
        [DataMember]
        public int EmailCount { get; set; }
        [DataMember]
        public int ProjectId { get; set; }
        [DataMember]
        public List<VeltaLiaProjectGraphNodeContract> Children { get; set; } = new List<VeltaLiaProjectGraphNodeContract>();
        /// <summary>
        /// Not a data member, so only Children cross the wire. After deserialization every Parent
        /// is null until code walks the tree and sets it.
        /// </summary>
        public VeltaLiaProjectGraphNodeContract Parent { get; set; }
    }
}
