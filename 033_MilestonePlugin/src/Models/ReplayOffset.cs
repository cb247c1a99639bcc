/*
 * Loads the replay offset choices from an XML resource: Enumerate parses the resource on every
 * call and turns each offset element under a replayoffsets root into a ReplayOffset tied to the
 * given camera, holding a number of seconds and a display label.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using MilestonePlugin.Properties;


namespace MilestonePlugin.Models
{
    public class ReplayOffset
    {
        private const string XML_Root = "replayoffsets";
        private const string XML_Offset = "offset";
        private const string XML_Seconds = "seconds";

        public ReplayOffset(int offset, string label, CameraModel camera)
        {
            Offset = offset;
            Label = label;
            Camera = camera;
        }

        public ReplayOffset(XElement offsetElement, CameraModel camera)
            : this(0, "Now", camera)
        {
            // Any other element keeps the defaults of 0 seconds and "Now". A missing or
            // non-numeric seconds attribute gives 0, e.g. seconds="30" gives 30, and the label is
            // the element's text.
            if ((offsetElement != null) && (offsetElement.Name == XML_Offset))
            {
                var attribute = offsetElement.Attribute(XML_Seconds);
                int seconds = 0;
                if (attribute != null)
                {
                    int.TryParse(attribute.Value, out seconds);
                }
                Label = offsetElement.Value;
                Offset = seconds;
            }
        }

        public int Offset { get; private set; }

        public string Label { get; private set; }

        public CameraModel Camera { get; private set; }

        public static List<ReplayOffset> Enumerate(CameraModel camera)
        {
            var doc = XDocument.Parse(Resources.ReplayOffsets);
            var replayOffsets = new List<ReplayOffset>();

            // A missing or differently named root yields an empty list rather than an error.
            if (doc.Root != null && doc.Root.Name == XML_Root)
            {
                replayOffsets.AddRange(
                    doc.Root.Elements(XML_Offset).Select(item => new ReplayOffset(item, camera)));
            }

            return replayOffsets;
        }
    }
}
