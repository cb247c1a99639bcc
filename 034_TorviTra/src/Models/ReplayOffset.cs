/*
 * Builds the list of replay offsets for a camera from the ReplayOffsets XML resource, where each
 * offset element gives a label as its text and a second count in its seconds attribute. Enumerate
 * parses the resource and turns every offset child of a replayoffsets root into one instance
 * sharing the given camera.
 */
using TorviTra.RestClient;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace TorviTra.Models
{
    public class ReplayOffset
    {
    #region Constants

        private const string XmlRoot = "replayoffsets";
        private const string XmlOffset = "offset";
        private const string XmlSeconds = "seconds";

    #endregion

    #region Constructors

        public ReplayOffset(int offset, string label, CameraModel camera)
        {
            Offset = offset;
            Label = label;
            Camera = camera;
        }

        /// <summary>
        /// Starts from 0 seconds labelled "Now" and keeps those values when the element is null or
        /// not named offset.
        /// </summary>
        public ReplayOffset(XElement offsetElement, CameraModel camera) : this(0, "Now", camera)
        {
            if (offsetElement != null && offsetElement.Name == XmlOffset)
            {
                XAttribute offsetSecondsAttribute = offsetElement.Attribute(XmlSeconds);
                int offsetSeconds = 0;
                // A missing or non-numeric seconds attribute leaves the offset at 0, since
                // TryParse sets its out value to 0 on failure.
                if (offsetSecondsAttribute != null)
                    int.TryParse(offsetSecondsAttribute.Value, out offsetSeconds);
                Label = offsetElement.Value;
                Offset = offsetSeconds;
            }
        }

    #endregion

    #region Properties

        public int Offset
        {
            get;
            private set;
        }

        public string Label
        {
            get;
            private set;
        }

        public CameraModel Camera
        {
            get;
            private set;
        }

    #endregion

    #region Methods

        public static List<ReplayOffset> Enumerate(CameraModel camera)
        {
            var document = XDocument.Parse(Properties.Resources.ReplayOffsets);
            if (document.Root != null && document.Root.Name == XmlRoot)
            {
                return document.Root.Elements(XmlOffset).Select(item => new ReplayOffset(item, camera)).ToList();
            }
            // A wrong or missing root yields an empty list rather than an error; malformed XML
            // still throws from XDocument.Parse.
            return new List<ReplayOffset>();
        }
    #endregion
    }
}
