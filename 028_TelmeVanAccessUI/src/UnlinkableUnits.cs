using TelmeVan.Access.Common;
using System;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Abstract unlinked engage lock class.  This class is used for devices that are
    /// associated with a lock, but no I/O point is associated with them.
    /// </summary>
    public abstract class UnlinkedEngageLock : EngageLock
    {
        /// <summary>
        /// initializes an EngageLock object
        /// </summary>
        /// <param name="id"></param>
        /// <param name="nameSpaceId"></param>
        protected UnlinkedEngageLock(int id, Int16 nameSpaceId) : base(id)
        {
            // Each subclass passes a fixed namespace id, and it is assigned after the EngageLock
            // constructor so it overrides the base value.
            NameSpaceID = nameSpaceId;
        }

        /// <summary>
        /// initializes an EngageLock object
        /// </summary>
        /// <param name="id"></param>
        /// <param name="nameSpaceId"></param>
        /// <param name="parent"></param>
        protected UnlinkedEngageLock(int id, Int16 nameSpaceId, object parent) : base(id, parent)
        {
            // The parent overload sets the same namespace id as the other constructors, so every
            // construction path gives the same id for a given subclass.
            NameSpaceID = nameSpaceId;
        }

        /// <summary>
        /// initializes an EngageLock object
        /// </summary>
        /// <param name="linkNode"></param>
        /// <param name="nameSpaceId"></param>
        protected UnlinkedEngageLock(LinkNode linkNode, Int16 nameSpaceId) : base(linkNode)
        {
            // Construction from a link node keeps the subclass namespace id as well, so a lock
            // loaded from a link keeps its device type.
            NameSpaceID = nameSpaceId;
        }
    }

    /// <summary>
    /// Unlinkable Engage locks - NDE reader.  Used for representing NDE devices in the
    /// access units.
    /// </summary>
    public class UnlinkedEngageLockNde : UnlinkedEngageLock
    {
        /// <summary>
        /// Creates an NDE collection
        /// </summary>
        /// <param name="id">The database id of the lock</param>
        public UnlinkedEngageLockNde(int id) : base(id, 183)
        {
        }

        /// <summary>
        /// creates the NDE object
        /// </summary>
        /// <param name="id">databae id of the door</param>
        /// <param name="parent">parent node</param>
        public UnlinkedEngageLockNde(int id, object parent) : base(id, 183, parent)
        {
        }

        /// <summary>
        /// creates the NDE object
        /// </summary>
        /// <param name="linkNode">linknode of the door</param>
        public UnlinkedEngageLockNde(LinkNode linkNode) : base(linkNode, 183)
        {
        }
    }


    /// <summary>
    /// Unlinkable Engage lock - SC device.  Used for representing SC devices in the
    ///     access units.
    ///     </summary>
    public class UnlinkedEngageLockSc : UnlinkedEngageLock
    {
        /// <summary>
        /// creates an SC device
        /// </summary>
        /// <param name="id">database id</param>
        public UnlinkedEngageLockSc(int id) : base(id, 185)
        {
        }

        /// <summary>
        /// creates an SC device
        /// </summary>
        /// <param name="id">database id</param>
        /// <param name="parent">parent node</param>
        public UnlinkedEngageLockSc(int id, object parent) : base(id, 185, parent)
        {
        }

        /// <summary>
        /// creates an SC device
        /// </summary>
        /// <param name="linkNode">linknode of the door</param>
        public UnlinkedEngageLockSc(LinkNode linkNode) : base(linkNode, 185)
        {
        }
    }

    /// <summary>
    /// Unlinkable Engage lock - LE device.  Used for representing LE devices in the
    ///     access units.
    ///     </summary>
    public class UnlinkedEngageLockLe : UnlinkedEngageLock
    {
        /// <summary>
        /// initializes an LE device
        /// </summary>
        /// <param name="id">database id</param>
        public UnlinkedEngageLockLe(int id) : base(id, 187)
        {
        }

        /// <summary>
        /// initializes an LE device
        /// </summary>
        /// <param name="id">database id</param>
        /// <param name="parent">parent node</param>
        public UnlinkedEngageLockLe(int id, object parent) : base(id, 187, parent)
        {
        }

        /// <summary>
        /// initializes an LE device
        /// </summary>
        /// <param name="linkNode">linknode of the door</param>
        public UnlinkedEngageLockLe(LinkNode linkNode) : base(linkNode, 187)
        {
        }
    }

    /// <summary>
    /// Unlinkable Engage lock - RMRU device.  Used for representing RMRU devices in the
    ///     access units.
    ///     </summary>
    public class UnlinkedEngageLockRmru : UnlinkedEngageLock
    {
        /// <summary>
        /// initializes an RMRU device
        /// </summary>
        /// <param name="id">database id</param>
        public UnlinkedEngageLockRmru(int id) : base(id, 211)
        {
        }

        /// <summary>
        /// initializes an RMRU device
        /// </summary>
        /// <param name="id">database id</param>
        /// <param name="parent">parent node</param>
        public UnlinkedEngageLockRmru(int id, object parent) : base(id, 211, parent)
        {
        }

        /// <summary>
        /// initializes an RMRU device
        /// </summary>
        /// <param name="linkNode">linknode of the door</param>
        public UnlinkedEngageLockRmru(LinkNode linkNode) : base(linkNode, 211)
        {
        }
    }

    /// <summary>
    /// Unlinkable Engage lock - CTE device.  Used for representing CTE devices in the
    ///     access units.
    ///     </summary>
    public class UnlinkedEngageLockCte : UnlinkedEngageLock
    {
        /// <summary>
        /// initializes an CTE device
        /// </summary>
        /// <param name="id">database id</param>
        public UnlinkedEngageLockCte(int id) : base(id, 213)
        {
        }

        /// <summary>
        /// initializes an CTE device
        /// </summary>
        /// <param name="id">database id</param>
        /// <param name="parent">parent node</param>
        public UnlinkedEngageLockCte(int id, object parent) : base(id, 213, parent)
        {
        }

        /// <summary>
        /// initializes an CTE device
        /// </summary>
        /// <param name="linkNode">linknode of the door</param>
        public UnlinkedEngageLockCte(LinkNode linkNode) : base(linkNode, 213)
        {
        }
    }
}
