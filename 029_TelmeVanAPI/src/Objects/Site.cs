/*
 * Wraps a Premisys site with no properties of its own; ReadProperties reads nothing.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Site : ApiBaseObject
    {
        public Site(Premisys.Site site) : base(site)
        {
        }

        protected override void ReadProperties()
        {
        }
    }
}
