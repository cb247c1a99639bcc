using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts {
    /// <summary>
    /// <para xml:lang="en">Defines file type for IdFile entity.</para>
    /// </summary>
    [DataContract]
    public enum IDFileType {
        /// <summary>
        /// <para xml:lang="en">Sound.</para>
        /// </summary>
        [EnumMember]
        Sound,
        /// <summary>
        /// <para xml:lang="en">XML.</para> 
        /// </summary>
        [EnumMember]
        XML,
        /// <summary>
        /// <para xml:lang="en">Photo.</para>
        /// </summary>
        [EnumMember]
        Photo,
        /// <summary>
        /// <para xml:lang="en">Image.</para>
        /// </summary>
        [EnumMember]
        Image,
        /// <summary>
        /// <para xml:lang="en">Report.</para>
        /// </summary>
        [EnumMember]
        Report,
        /// <summary>
        /// <para xml:lang="en">Config.</para>
        /// </summary>
        [EnumMember]
        Config,
        /// <summary>
        /// <para xml:lang="en">Miscelaneous.</para>
        /// </summary>
        [EnumMember]
        Misc,
        /// <summary>
        /// <para xml:lang="en">Plugin.</para>
        /// </summary>
        [EnumMember]
        Plugin,
        /// <summary>
        /// <para xml:lang="en">Patch.</para>
        /// </summary>
        [EnumMember]
        Patch,
        /// <summary>
        /// <para xml:lang="en">Upgrade module.</para>
        /// </summary>
        [EnumMember]
        Upgrade,
        /// <summary>
        /// <para xml:lang="en">Arvhive.</para>
        /// </summary>
        [EnumMember]
        Archive,

        // The names the access UI uses for the sound files; they stay out of the contract.
        Sounds = Sound,
        eSound = Sound
    }
}
