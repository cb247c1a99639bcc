/*
 * Holds a camera preset identifier as a video action and converts it to and from the shared action
 * XML, in which actiontype is written as GotoPreset and the identifier as presetid.
 */
using System.Xml.Linq;

namespace TorviTra.Actions
{
    public class GotoPresetAction : VideoActionBase
    {
        private const string XmlPresetId = "presetid";

        public string PresetId;
        
        /// <summary>
        /// Private, so instances come only from CreateFromXml or GeneratePresetActionXml.
        /// </summary>
        private GotoPresetAction(string presetId)
        {
            PresetId = presetId;
        }

        public override XDocument ToXml()
        {
            return new XDocument(
                new XDeclaration("1.0", "utf-8", "yes"),
                new XElement(XmlAction,
                    new XElement(XmlActionType, (int)Enums.VideoAction.GotoPreset),
                    new XElement(XmlPresetId, PresetId))
            );
        }
        
        
        public static GotoPresetAction CreateFromXml(string actionConfig)
        {
            if (string.IsNullOrEmpty(actionConfig))
            {
                return null;
            }
            // XDocument.Parse throws on malformed XML rather than returning null.
            return CreateFromXml(XDocument.Parse(actionConfig));
        }

        public static GotoPresetAction CreateFromXml(XDocument actionConfig)
        {
            // Reads presetid directly under the root and does not check actiontype. A missing
            // element gives null, while an empty element gives an empty preset id.
            var presetId = actionConfig?.Root?.Element(XmlPresetId)?.Value;
            if (presetId == null)
                return null;
            
            return new GotoPresetAction(presetId);
        }


        public static XDocument GeneratePresetActionXml(string presetId)
        {
            var action = new GotoPresetAction(presetId);
            return action.ToXml();
        }
    }
}
