/*
 * Serializable alarm response holding an id and the response text.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AlarmResponse
    {
        #region Constructors
        #endregion

        #region Properties
        /// <summary>
        /// The Alarm Response Identifier
        /// </summary>
        [DataMember]
        public int Id { get; set; }
        [DataMember]
        public string Response { get; set; }
        /// <summary>
        /// Name has no [DataMember], so DataContractSerializer leaves it out of the serialized
        /// form.
        /// </summary>
        public string Name { get; set; }

        #endregion
    }
}
