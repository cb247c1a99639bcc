/*
 * Defines the shared base for XML-backed video actions and turns an action document into the
 * matching subclass. The actiontype element is read and matched against the VideoAction enum.
 * DisplayVideoClip and GotoPreset documents are handed to their own parsers, while any other type
 * yields null.
 */
using System;
using System.Xml.Linq;
using MilestonePlugin.Enums;

namespace MilestonePlugin.Actions
{
    public abstract class VideoActionBase
    {
        public const string XML_ActionType = "actiontype";

        public const string XML_Action = "action";

        public abstract XDocument ToXml();

        public static bool Validate(string actionConfig, out string errorMessage)
        {
            // Both overloads accept every input, returning true with an empty message whatever the
            // document holds.
            errorMessage = string.Empty;

            return true;
        }

        public static bool Validate(XDocument actionConfig, out string errorMessage)
        {
            errorMessage = string.Empty;

            return true;
        }

        /// <summary>
        /// Creates and returns a video action based on provided actionConfig XML
        /// </summary>
        /// <param name="actionConfig"></param>
        /// <returns></returns>
        public static VideoActionBase CreateFromXML(XDocument actionConfig)
        {
            VideoActionBase videoAction = null;
            VideoAction action = ParseActionType(actionConfig);

            // The subclass parsers never look at actiontype, so this switch is where the type is
            // enforced; DisplayLiveVideo and Unknown fall through and return null.
            switch (action)
            {
                case VideoAction.DisplayVideoClip:
                    videoAction = DisplayVideoClipAction.CreateFromXML(actionConfig);
                    break;
                case VideoAction.GotoPreset:
                    videoAction = GotoPresetAction.CreateFromXML(actionConfig);
                    break;
                case VideoAction.DisplayLiveVideo:
                    break;
            }

            return videoAction;
        }

        public static VideoActionBase CreateFromXML(string actionConfig)
        {
            VideoActionBase videoAction = null;

            if (!string.IsNullOrEmpty(actionConfig))
            {
                videoAction = CreateFromXML(XDocument.Parse(actionConfig));
            }

            return videoAction;
        }

        private static VideoAction ParseActionType(XDocument actionConfig)
        {
            // Unknown is returned when the document, its root or the actiontype element is
            // missing.
            var actionMode = VideoAction.Unknown;

            if (actionConfig != null)
            {
                var xElement = actionConfig.Root;
                if (xElement != null)
                {
                    var actionXElement = xElement.Element(XML_ActionType);
                    if (actionXElement != null)
                    {
                        int value = -1;
                        // Non-integer text leaves the result Unknown. Otherwise each enum member
                        // is cast to Int16 and compared, and the first match wins.
                        if (Int32.TryParse(actionXElement.Value, out value))
                        {
                            foreach (VideoAction action in Enum.GetValues(typeof(VideoAction)))
                            {
                                if (value == (Int16)action)
                                {
                                    actionMode = action;
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            return actionMode;
        }
    }
}
