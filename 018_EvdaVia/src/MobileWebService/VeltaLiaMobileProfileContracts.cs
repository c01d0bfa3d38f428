/*
 * Data contracts for a nested roster reply: a list of employee groups, each with its id, name and
 * employees, alongside an ErrorMessage. Group ids are long while employee ids are int.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaEmployeeGroupListContract
    {
        [DataMember]
        public IEnumerable<VeltaLiaEmployeeGroupContract> EmployeeGroups { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaEmployeeGroupContract
    {
        [DataMember]
        public long GroupId { get; set; }
        [DataMember]
        public string GroupName { get; set; } = string.Empty;
        /// <summary>
        /// Has no initializer, so it stays null until set, unlike the string members.
        /// </summary>
        [DataMember]
        public IEnumerable<VeltaLiaEmployeeContract> EmployeeList { get; set; }
    }

    [DataContract]
    public class VeltaLiaEmployeeContract
    {
        [DataMember]
        public int EmployeeId { get; set; }
        [DataMember]
        public string FirstName { get; set; } = string.Empty;
        [DataMember]
        public string LastName { get; set; } = string.Empty;
    }
}
