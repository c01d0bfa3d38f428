/*
 * Data contracts for the project list reply, plus helpers on each project item: mapping a project
 * type to an image file name, filtering by search text, and showing the item by its name.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvdaVia.MobileWebService
{
    [DataContract]
    public class VeltaLiaProjectListContract
    {
        /// <summary>
        /// Has no initializer, so a reply built without projects carries null here, not an empty
        /// list.
        /// </summary>
        [DataMember]
        public IEnumerable<VeltaLiaProjectItem> ProjectList { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; } = string.Empty;
    }

    [DataContract]
    public class VeltaLiaProjectItem
    {
        [DataMember]
        public int Id { get; set; }
        [DataMember]
        public string Name { get; set; } = string.Empty;
        [DataMember]
        public string ImageName { get; set; } = string.Empty;
        [DataMember]
        public string Type { get; set; } = string.Empty;
        [DataMember]
        public string Status { get; set; } = string.Empty;
        [DataMember]
        public string JobQuote { get; set; } = string.Empty;

        /// <summary>
        /// Matches the type exactly and with case, so "job" falls to the default and yields an
        /// empty string. Only "DesignerSuite" consults the flag: true gives "Design360.bmp" and
        /// false gives "DesignerSuite.bmp".
        /// </summary>
        public static string GetImageName(string strProjectType, bool boolIsStudio360)
        {
            switch (strProjectType)
            {
                case "Job":
                    return "Job.bmp";
                case "Estimate":
                    return "Estimate.bmp";
                case "DesignerSuite":
                    if (boolIsStudio360)
                    {
                        return "Design360.bmp";
                    }
                    else
                    {
                        return "DesignerSuite.bmp";
                    }
                case "CustomerSite":
                    return "CustomerSite.bmp";
                case "Library":
                    return "Library.bmp";
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Used to easily filter this item using the Project Item Filter on the PickList
        /// </summary>
        /// <param name="strTextToSearch"></param>
        /// <returns></returns>
        public bool ContainsText(string strTextToSearch)
        {
            // Does an ordinal, case-insensitive substring match over Name, Type, Status and
            // JobQuote; Id and ImageName are not searched. An empty search text matches every
            // item.
            if (this.Name.IndexOf(strTextToSearch, StringComparison.OrdinalIgnoreCase) >= 0 ||
                this.Type.IndexOf(strTextToSearch, StringComparison.OrdinalIgnoreCase) >= 0 ||
                this.Status.IndexOf(strTextToSearch, StringComparison.OrdinalIgnoreCase) >= 0 ||
                this.JobQuote.IndexOf(strTextToSearch, StringComparison.OrdinalIgnoreCase) >= 0)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Any display that renders items through ToString shows the project name.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
