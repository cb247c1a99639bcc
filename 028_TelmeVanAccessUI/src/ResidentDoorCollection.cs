using System;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Class to contain collection of ResidentDoor objects.
    /// </summary>
    public class ResidentDoorCollection : AccessBOCollection
    {
        #region Constructor

        /// <summary>
        /// Constructor - Initializes ResidentDoorCollection
        /// </summary>
        /// <param name="linkNode">The link node associated with this collection</param>
        /// <param name="maxIndex">The maximum count beyond which an exception will be thrown</param>
        public ResidentDoorCollection(LinkNode linkNode, int maxIndex) : base(linkNode, maxIndex)
        {
        }

        /// <summary>
        /// Constructor - Initializes ResidentDoorCollection in the standalone mode
        /// </summary>
        public ResidentDoorCollection() : base(0, null, "MaxNdeLocks")
        {
        }

        #endregion

        #region Other Methods and Functions

        /// <summary>
        /// Add a entity to this collection
        /// </summary>
        /// <returns>The added AccessBO entity</returns>
        public override object AddChild()
        {
            // This stays null when no id is available or the handler swallows an error, so callers
            // have to check the result for null.
            ResidentDoor rd = null;
            try
            {
                //Get next available ossItemId from the DB
                int ossItemId = FindNextDatabaseID("AccessControlReader", "ACR_ID");

                // FindNextDatabaseID reports that no id could be found by returning -1. In that
                // case nothing is added, and null is returned without an exception.
                if (ossItemId != -1)
                {
                    rd = new ResidentDoor(ossItemId, this);
                    // Add can throw once the collection reaches the maximum given to the
                    // constructor. That error is wrapped as an add-child failure.
                    Add(rd);
                }
            }
            catch (IDDataException idDataException)
            {
                if (AppContext.One.ExHandler.Handle(idDataException))
                {
                    throw;
                }
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                // Errors other than id errors are wrapped so the handler always sees an add-child
                // failure that keeps the original as its inner exception.
                var accessAddChildException = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, exception);
                if (AppContext.One.ExHandler.Handle(accessAddChildException))
                {
                    throw accessAddChildException;
                }
            }

            return rd;
        }

        #endregion
    }
}
