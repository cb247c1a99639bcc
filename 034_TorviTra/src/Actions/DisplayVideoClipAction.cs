using System;
using System.Globalization;
using System.Xml.Linq;

namespace TorviTra.Actions
{
    /// <summary>
    /// Provides users with an easy way to access different systems and available functionalities through a Elmebex integration.
    /// Performs a pop-up of a Elmebex video clip
    /// </summary>
    public class DisplayVideoClipAction : VideoActionBase
    {
        #region Constants
        private const string XmlRetrievalTime = "retrievaltime";
        private const string XmlPreEvent = "preevent";
        private const string XmlPostEvent = "postevent";

        private const int ClipDefaultIntervalTime = 30;
        #endregion

        #region Fields
        private DateTime _retrievalTime;
        #endregion

 
        #region Construction
        /// <summary>
        ///  Construction: Performs a pop-up of a video-clip from the video recorded at the given client's current time at the current capture device. 
        /// </summary>
        public DisplayVideoClipAction() : this(DateTime.Now, ClipDefaultIntervalTime, ClipDefaultIntervalTime) { }

        /// <summary>
        ///  Construction: Performs a pop-up of a video-clip from the video recorded at the given client's retrieval time at the current capture device. 
        /// </summary>
        /// <param name="retrievalTime">In the recorded video, which is to be played back.</param>
        public DisplayVideoClipAction(DateTime retrievalTime) : this(retrievalTime, ClipDefaultIntervalTime, ClipDefaultIntervalTime) { }

        /// <summary>
        /// Construction: Performs a pop-up of a video-clip from the video recorded at the given client's retrieval time at the current capture device.
        /// </summary>
        /// <param name="retrievalTime">In the recorded video, which is to be played back.</param>
        /// <param name="preEvent">The amount of seconds of the clip’s length, which is to be played before the given retrieval time.</param>
        /// <param name="postEvent">The amount of seconds of the clip’s length, which is to be played after the given retrieval time.</param>
        public DisplayVideoClipAction(DateTime retrievalTime, int preEvent, int postEvent)
        {
            RetrievalTime = retrievalTime;
            PreEvent = preEvent;
            PostEvent = postEvent;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets/Sets the client's retrieval time. When the clip is to be played.
        /// </summary>
        public DateTime RetrievalTime
        {
            get => _retrievalTime;
            set => _retrievalTime = value.ToUniversalTime();
        }

        /// <summary>
        /// Gets/Sets the amount of seconds to play before <see cref="RetrievalTime"/>. 
        /// </summary>
        public int PreEvent { get; set; }

        /// <summary>
        /// Gets/Sets the amount of seconds to play after <see cref="RetrievalTime"/>. 
        /// </summary>
        public int PostEvent { get; set; }

        #endregion

        /// <summary>
        /// Creates an XML rule from the current instance's parameters.
        /// </summary>
        /// <returns>An <see cref="XDocument"/> representing the discrete parameters of the class.</returns>
        public override XDocument ToXml()
        {
            object[] events = null;
            if (PreEvent >= 0 || PostEvent >= 0)
            {
                events = new object[]
                {
                    new XElement(XmlPreEvent, PreEvent), 
                    new XElement(XmlPostEvent, PostEvent)
                };
            }

            return new XDocument(
                new XDeclaration("1.0", "utf-8", "yes"),
                new XElement(XmlAction, new XElement(XmlActionType, (int)Enums.VideoAction.DisplayVideoClip), new XElement(XmlRetrievalTime, RetrievalTime), events)
                );
        }

        /// <summary>
        /// Generates an instance of the <see cref="DisplayVideoClipAction"/> according to the given 
        /// action configuration string.
        /// </summary>
        /// <param name="actionConfig">A string containing an XML configuration.</param>
        /// <returns>Instance of the class or Null on error.</returns>
        public static DisplayVideoClipAction CreateFromXml(string actionConfig)
        {
            if (string.IsNullOrEmpty(actionConfig))
            {
                return null;
            }
            return CreateFromXml(XDocument.Parse(actionConfig));
        }

        /// <summary>
        /// Generates an instance of the <see cref="DisplayVideoClipAction"/> according to the given 
        /// action configuration.
        /// </summary>
        /// <param name="actionConfig">An XML document with the discrete parameters for the action.</param>
        /// <returns>Instance of the class or Null on error.</returns>
        public static DisplayVideoClipAction CreateFromXml(XDocument actionConfig)
        {
            DisplayVideoClipAction action = null;
            var root = actionConfig?.Root;
            if (root != null)
            {
                var preTime = ClipDefaultIntervalTime;
                var postTime = ClipDefaultIntervalTime;

                var retrievalTime = root.Element(XmlRetrievalTime)?.Value;
                var pre = root.Element(XmlPreEvent);
                var post = root.Element(XmlPostEvent);

                if (pre != null)
                {
                    int.TryParse(pre.Value, out preTime);
                }

                if (post != null)
                {
                    int.TryParse(post.Value, out postTime);
                }

                if (!string.IsNullOrEmpty(retrievalTime) && DateTime.TryParse(retrievalTime, null, DateTimeStyles.AssumeUniversal, out var retrievalDateTime))
                {
                    action = new DisplayVideoClipAction(retrievalDateTime, preTime, postTime);
                }
            }

            return action;
        }
    }
}
