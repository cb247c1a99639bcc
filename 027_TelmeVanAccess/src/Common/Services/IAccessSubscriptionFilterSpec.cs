using System;

namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Defines the filter criteria used when subscribing to access eventing services. This type
    /// can be implemented by consumers and passed into the eventing subscription API. 
    ///
    /// Null instances are very well supported by all implementations.
    /// </summary>
    public interface IAccessSubscriptionFilterSpec
    {
        /// <summary>
        /// String that describes this instance. Can be used for logging and debugging purposes.
        /// </summary>
        string Description
        {
            get;
        }

        /// <summary>
        /// The Has flags report whether a criterion list is non-empty. An empty list places no
        /// restriction on that field.
        /// </summary>
        bool HasSiteIDs
        {
            get;
        }

        bool HasChannelIDs
        {
            get;
        }

        bool HasPanelIDs
        {
            get;
        }

        bool HasGatewayIDs
        {
            get;
        }

        bool HasSourceIDs
        {
            get;
        }

        /// <summary>
        /// Site IDs are added together with a namespace ID, unlike the other ID lists, which take a
        /// bare short.
        /// </summary>
        void AddSiteID(short namespaceId, short id);
        /// <summary>
        /// Every ID in the array is added under the one namespace given.
        /// </summary>
        void AddSiteID(short namespaceId, short[] id);

        /// <summary>
        /// After a Clear call, the matching Has flag is expected to read false.
        /// </summary>
        void ClearSiteIDs();

        void AddChannelID(short id);
        void AddChannelID(short[] id);

        void ClearChannelIDs();

        void AddPanelID(short id);
        void AddPanelID(short[] id);

        void ClearPanelIDs();

        /// <summary>
        /// The spec keeps gateway IDs, while the fields interface exposes only SourceID. How
        /// gateway IDs are matched depends on the implementation.
        /// </summary>
        void AddGatewayID(short id);
        void AddGatewayID(short[] id);

        void ClearGatewayIDs();

        void AddSourceID(short id);
        void AddSourceID(short[] id);

        void ClearSourceIDs();

        /// <summary>
        /// Returns true if and only if the given transaction fields match the criteria defined in this instance.
        /// </summary>
        /// <param name="fields">The fields to match the filter spec against</param>
        bool Matches(IAccessFilterFields fields);

        /// <summary>
        /// Merges into the argument spec, so the argument is the one changed.
        /// </summary>
        void AddTo(IAccessSubscriptionFilterSpec spec);
    }
}
