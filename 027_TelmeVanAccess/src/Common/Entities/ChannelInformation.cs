using System;
using System.ComponentModel;
using TelmeVan.Premisys;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.Entities
{
    /// <summary>
    /// This class is used to send settings information to the underlying Mercury API DLL and
    /// recieve information back from it.
    /// </summary>
    [Serializable]
    public class ChannelInformation
    {
        /// <summary>
        /// Boolean flag if this channel began "in service."
        /// </summary>
        private Boolean _bChannelInformationFound;

        /// <summary>
        /// MercCmdChannel structure to return Mercury channel information back to calling
        /// method.
        /// </summary>
        private MERC_CMD_CHANNEL _channelStruct;

        /// <summary>
        /// Boolean flag if this channel began "in service."
        /// </summary>
        public Boolean FoundInService
        {
            get { return this._bChannelInformationFound; }
            set { this._bChannelInformationFound = value; }
        } // FoundInService

        /// <summary>
        /// MercCmdChannel structure to return Mercury channel information back to calling
        /// method.
        /// </summary>
        public MERC_CMD_CHANNEL ChannelStructure
        {
            // MERC_CMD_CHANNEL is a struct, so the getter returns a copy. Changing a field on the
            // result does not change this object unless the whole value is assigned back.
            get { return this._channelStruct; }
            set { this._channelStruct = value; }
        } // ChannelStructure

        /// <summary>
        /// Default constructor.
        /// </summary>
        [Localizable(false)]
        public ChannelInformation()
        {
            try
            {
                // The parameterless constructor marks the channel as not found and holds a default
                // structure. Callers should check FoundInService before trusting ChannelStructure.
                this._bChannelInformationFound = false;
                this._channelStruct = new MERC_CMD_CHANNEL();
            } // try
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            } // catch
        } // ChannelInformation()

        /// <summary>
        /// Constructor of in service channel.
        /// </summary>
        /// <param name="channelStructure">Containing information on this channel.</param>
        [Localizable(false)]
        public ChannelInformation(MERC_CMD_CHANNEL channelStructure)
        {
            try
            {
                // Passing a structure always marks the channel as found, whatever the structure
                // holds.
                this._bChannelInformationFound = true;
                this._channelStruct = channelStructure;
            } // try
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            } // catch
        } // ChannelInformation(MERC_CMD_CHANNEL)
    }
}
