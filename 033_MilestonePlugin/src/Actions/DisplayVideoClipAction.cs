/*
 * Represents a video action that shows a recorded clip around a moment in time, and converts it to
 * and from an "action" XML document. The retrieval time is held in UTC. The clip window is given
 * by PreEvent and PostEvent, which default to 30 when they are not supplied. ToXml writes the
 * action type, the retrieval time and, in most cases, the two window values. CreateFromXML reads
 * them back and yields null when the document or its retrieval time is missing or cannot be
 * parsed.
 */
using System;
using System.Xml.Linq;

namespace MilestonePlugin.Actions
{
    public class DisplayVideoClipAction : VideoActionBase
    {
        private const string XML_RETRIEVAL_TIME = "retrievaltime";

        /// <summary>
        /// Default used for both PreEvent and PostEvent by the shorter constructors, and by
        /// CreateFromXML when an element is absent.
        /// </summary>
        private const int ClipDefaultIntervalTime = 30;

        private DateTime _RetrievalTime;
               
        public DisplayVideoClipAction()
            : this(DateTime.Now, ClipDefaultIntervalTime, ClipDefaultIntervalTime)
        {
        }

        public DisplayVideoClipAction(DateTime retrievalTime) 
            : this(retrievalTime, ClipDefaultIntervalTime, ClipDefaultIntervalTime)
        {
        }

        public DisplayVideoClipAction(DateTime retrievalTime,int preevent, int postevent)
        {
            this.RetrievalTime = retrievalTime;
            this.PreEvent = preevent;
            this.PostEvent = postevent;
        }

        public DateTime RetrievalTime
        {
            get
            {
                return this._RetrievalTime;
            }
            set
            {
                // Every assigned value is normalised to UTC: ToUniversalTime treats a DateTime of
                // Kind Unspecified as local time, and keeps one already of Kind Utc as it is.
                this._RetrievalTime = value.ToUniversalTime();
            }
        }


        public int PreEvent { get; set; }


        public int PostEvent { get; set; }

        //DisplayVideoClip Action XML Sample
        //<action>
        //  <actiontype>2</actiontype>
        //  <retrievaltime>02/19/2008 7:00:00 PM</retrievaltime>
        //  <preevent>30</preevent>
        //  <postevent>30</postevent>
        //</action>
        /// <summary>
        /// Returns the object's XML representation
        /// </summary>
        /// <returns></returns>
        public override XDocument ToXml()
        {
            object[] content = null;
            // The window elements are left out only when both values are negative, e.g. PreEvent
            // -1 and PostEvent -1; a null content array adds nothing to the action element.
            if(PreEvent >= 0 || PostEvent >= 0)
                content = new object[] {                          
                          new XElement("preevent", this.PreEvent),
                          new XElement("postevent", this.PostEvent)
                      };
            return new XDocument(
                      new XDeclaration("1.0", "utf-8", "yes"),
                      new XElement(XML_Action,
                          new XElement(XML_ActionType, (int)MilestonePlugin.Enums.VideoAction.DisplayVideoClip),               
                          new XElement(XML_RETRIEVAL_TIME, this.RetrievalTime),
                          content));
        }
        /// <summary>
        /// Creates and returns a DisplayVideoClipAction based on provided actionConfig XML
        /// </summary>
        /// <param name="actionConfig"></param>
        /// <returns></returns>
        public static DisplayVideoClipAction CreateFromXML(string actionConfig)
        {
            DisplayVideoClipAction videoAction = null;

            if (!string.IsNullOrEmpty(actionConfig))
            {
                // XDocument.Parse throws on malformed text, so only null or empty input yields
                // null here.
                videoAction = CreateFromXML(XDocument.Parse(actionConfig));
            }

            return videoAction;
        }

        public static DisplayVideoClipAction CreateFromXML(XDocument actionConfig)
        {
            DisplayVideoClipAction videoAction = null;

            if (actionConfig != null)
            {
                var mainElement = actionConfig.Root;
                if (mainElement != null)
                {                    
                    DateTime retrievalTimeValue;
                    int preevent = ClipDefaultIntervalTime;
                    int postevent = ClipDefaultIntervalTime;
                    var retrievalTimeElement = mainElement.Element(XML_RETRIEVAL_TIME);
                    var preeventElement = mainElement.Element("preevent");
                    var posteventElement = mainElement.Element("postevent");                    
                    if (preeventElement != null)
                    {
                        // TryParse writes 0 on failure, so a present but non-numeric value such as
                        // "abc" gives 0 rather than the default of 30.
                        Int32.TryParse(preeventElement.Value, out preevent);                        
                    }
                    if (posteventElement != null)
                    {
                        Int32.TryParse(posteventElement.Value, out postevent);                        
                    }
                    
                    if (retrievalTimeElement != null)
                    {
                        string retrievalTime = retrievalTimeElement.Value;
                        // AssumeUniversal reads a time with no zone as UTC. The parsed value comes
                        // back as local time, and the RetrievalTime setter turns it back into UTC,
                        // so the instant is kept.
                        if (
                            DateTime.TryParse(retrievalTime, null,
                                System.Globalization.DateTimeStyles.AssumeUniversal, out retrievalTimeValue))
                        {
                            videoAction = new DisplayVideoClipAction(retrievalTimeValue,preevent,postevent);
                        }
                    }                   

                }
            }

            return videoAction;
        }
    }
}
