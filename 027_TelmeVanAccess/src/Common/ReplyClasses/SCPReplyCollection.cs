using System;
using System.Collections;
using System.ComponentModel;
using TelmeVan;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// A specialized collection for SCP_REPLY objects.
    /// </summary>
    [Serializable]
    [Localizable(false)]
    public class SCPReplyCollection : CollectionBase
    {
        /// <summary>
        /// Indexer for returning SCP_REPLYs from the collection.
        /// </summary>
        public SCPReply this[int Index]
        {
            get
            {
                // The cast throws InvalidCastException if a non-SCPReply item was added through
                // the IList members of the base class.
                return ((SCPReply)InnerList[Index]);
            }
            set
            {
                InnerList[Index] = value;
            }
        }


        /// <summary>
        /// Constructor
        /// </summary>
        public SCPReplyCollection()
        {
            try
            {
                InnerList.Clear();
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                // Rethrows only when the shared handler asks for it; otherwise the failure is
                // swallowed after tracing. Every member below follows this pattern.
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Add a reply to the collection
        /// </summary>
        /// <param name="value">The SCP reply to add in object form</param>
        public void Add(SCPReply value)
        {
            try
            {
                int lIndex = 0;
                // The index returned by Add is never used.
                lIndex = InnerList.Add(value);
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Remove a reply from the collection
        /// </summary>
        /// <param name="value">The SCP reply to remove in object form</param>
        public void Remove(SCPReply value)
        {
            try
            {
                InnerList.Remove(value);
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Check the existence of the SCPReply in this collection
        /// </summary>
        /// <param name="value">The SCP reply to search for in object form</param>
        public bool Contains(SCPReply value)
        {
            bool bContained = false;
            try
            {
                // Uses Equals, and SCPReply does not override it, so this matches the same
                // instance, not equal content.
                bContained = InnerList.Contains(value);
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
            return bContained;
        }

        /// <summary>
        /// Remove the SCPReply from the specified index
        /// </summary>
        /// <param name="Index">The numeric index of the collection to be removed</param>
        public void RemoveAt(int Index)
        {
            try
            {
                InnerList.RemoveAt(Index);
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Empty the collection
        /// </summary>
        public void Clear()
        {
            try
            {
                InnerList.Clear();
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(Ex))
                {
                    throw;
                }
            }
        }

    }
}
