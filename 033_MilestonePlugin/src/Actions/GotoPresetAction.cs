/*
 * Represents a video action that moves a camera to a stored preset, identified by a number, and
 * converts it to and from an "action" XML document. Instances come only from CreateFromXML or
 * GeneratePresetActionXml, since the constructor is private.
 */
using System;
using System.Xml.Linq;

namespace MilestonePlugin.Actions
{ 
    public class GotoPresetAction : VideoActionBase
    {
        private const string XML_PresetId = "presetid";

        public int PresetId;

        private GotoPresetAction(int presetId)
        {
            this.PresetId = presetId;
        }

        //GotoPreset Action XML sample
        //<action>
        //  <actiontype>4</actiontype>
        //  <presetid>XXXX</presetid>
        //</action>
        /// <summary>
        /// Returns the object's XML representation
        /// </summary>
        /// <returns></returns>
        public override XDocument ToXml()
        {
            return new XDocument(
                      new XDeclaration("1.0", "utf-8", "yes"),
                      new XElement(XML_Action,
                          new XElement(XML_ActionType, (int)MilestonePlugin.Enums.VideoAction.GotoPreset),
                          new XElement(XML_PresetId, this.PresetId)));
        }

        /// <summary>
        /// Creates and returns a GotoPresetAction based on provided actionConfig XML
        /// </summary>
        /// <param name="actionConfig"></param>
        /// <returns></returns>
        public static GotoPresetAction CreateFromXML(string actionConfig)
        {
            GotoPresetAction videoAction = null;

            if (!string.IsNullOrEmpty(actionConfig))
            {              
                videoAction = CreateFromXML(XDocument.Parse(actionConfig));
            }

            return videoAction;
        }

        public static GotoPresetAction CreateFromXML(XDocument actionConfig)
        {
            GotoPresetAction videoAction = null;
            if (actionConfig != null)
            {
                var mainElement = actionConfig.Root;
                if (mainElement != null)
                {
                    var presetidElement = mainElement.Element(XML_PresetId);
                    if (presetidElement != null)
                    {                       
                        // Convert.ToInt16 throws for text that is not a number and for values
                        // outside -32768 to 32767, so "40000" fails here even though PresetId is
                        // an int. A missing presetid element yields null instead.
                        videoAction = new GotoPresetAction(Convert.ToInt16(presetidElement.Value));   
                    }
                }
            }

            return videoAction;
        }

        public static XDocument GeneratePresetActionXml(int presetId)
        {
            // Builds a throwaway instance only to produce its XML, letting callers turn a preset
            // number into an action document without holding an object.
            return new GotoPresetAction(presetId).ToXml();
        }
    }
}
