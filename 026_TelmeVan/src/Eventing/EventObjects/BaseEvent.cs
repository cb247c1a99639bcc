using System;

namespace TelmeVan.Eventing.EventObjects
{
    /// <summary>
    /// Abstract base class from which all event objects must inherit.
    /// </summary>
    [Serializable]
    public abstract class BaseEvent
    {
        /// <summary>
        /// Simple constructor to initialize common properties.
        /// </summary>
        /// <param name="priority">Priority of Log Event</param>
        /// <param name="suppressMachineUserInfo">Machine/user suppression</param>
        public BaseEvent (Logging.Priority priority, bool suppressMachineUserInfo)
        {
            // Suppression only changes MachineName. Username is left empty in both branches, so
            // any user name must be set afterwards through the property.
            if (suppressMachineUserInfo)
            {
                this.MachineName = String.Empty;
                this.Username = String.Empty;
            }
            else
            {
                // The name is captured when the event is constructed, not when it is later sent or
                // logged.
                this.MachineName = Environment.MachineName;
                this.Username = String.Empty;
            }
            this.EventPriority = priority;
        }

        /// <summary>
        /// Simple constructor to initialize common properties.
        /// </summary>
        /// <param name="priority">Priority of Log Event</param>
        public BaseEvent(Logging.Priority priority) : this(priority, false)
        { }

        /// <summary>
        /// Every event must supply this text, and the default long description is built on it.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public abstract string GetShortDescription();

        /// <summary>
        /// Derived classes should override this with more detailed event information.
        /// If not overridden, the underlying calls this to retrieve the long description.
        /// </summary>
        /// <returns></returns>
        [System.ComponentModel.Localizable(false)]
        public virtual string GetLongDescription()
        {
            // Example: short description "Door opened" on HOST1 with an empty Username gives "Door
            // opened on computer HOST1 by user ". A null property also formats as blank.
            return String.Format ("{0} on computer {1} by user {2}",
                this.GetShortDescription(),
                this.MachineName,
                this.Username);
        }

        /// <summary>
        /// Machine name on which the event was generated.
        /// </summary>
        public string MachineName { get; set; }

        /// <summary>
        /// Priority of event. Used for logging received events.
        /// </summary>
        public Logging.Priority EventPriority { get; set; }

        /// <summary>
        /// Associated Windows username of the user logged into the machine on which
        /// the event was generated. If not set in the derived class it will be
        /// the context of the user running the client through the server (web server
        /// if web client) at publish/raise time.
        /// </summary>
        public string Username { get; set; }
    }
}
