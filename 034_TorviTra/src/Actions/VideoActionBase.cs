using System.Xml.Linq;
using TorviTra.Enums;

namespace TorviTra.Actions
{
    public abstract class VideoActionBase
    {
        #region Constants
        /// <summary>
        /// Constant to be used for parsing an XML with Elmebex action configuration.
        /// <see cref="Enums.VideoAction"/> for values.
        /// </summary>
        public const string XmlActionType = "actiontype";
        public const string XmlAction = "action";
        #endregion

        public abstract XDocument ToXml();
        
        
        /// <summary>
        /// Validates a given XML action configuration
        /// </summary>
        /// <param name="actionConfig">An ActionConfiguration as XML</param>
        /// <param name="errorMessage">String to contain error messages if they occur</param>
        /// <returns>true if validation was successful; otherwise false.</returns>
        public static bool Validate(string actionConfig, out string errorMessage)
        {
            errorMessage = string.Empty;
            return true;
        }

        /// <summary>
        /// Validates a given XML action configuration
        /// </summary>
        /// <param name="actionConfig">An ActionConfiguration as XDocument</param>
        /// <param name="errorMessage">String to contain error messages if they occur</param>
        /// <returns>true if validation was successful; otherwise false.</returns>
        public static bool Validate(XDocument actionConfig, out string errorMessage)
        {
            errorMessage = string.Empty;
            return true;
        }

        /// <summary>
        /// Parses an XML document to obtain a configured VideoAction.
        /// </summary>
        /// <param name="actionConfig">The XML containing the VideoActionBase configuration</param>
        /// <returns></returns>
        public static VideoActionBase CreateFromXml(XDocument actionConfig)
        {
            VideoActionBase action = null;
            switch (ParseActionType(actionConfig))
            {
                case VideoAction.DisplayVideoClip:
                    action = DisplayVideoClipAction.CreateFromXml(actionConfig);
                    break;

                case VideoAction.GotoPreset:
                    action = GotoPresetAction.CreateFromXml(actionConfig);
                    break;

                case VideoAction.DisplayLiveVideo:
                    break;
            }

            return action;
        }

        public static VideoActionBase CreateFromXml(string actionConfig)
        {
            if (string.IsNullOrEmpty(actionConfig))
            {
                return null;
            }
            return CreateFromXml(XDocument.Parse(actionConfig));
        }

        private static VideoAction ParseActionType(XDocument actionConfig)
        {
            var actionType = actionConfig?.Root?.Element(XmlActionType)?.Value;

            if (int.TryParse(actionType, out int type))
            {
                foreach (VideoAction action in System.Enum.GetValues(typeof(VideoAction)))
                {
                    if (type == (int)action)
                    {
                        return action;
                    }
                }
            }

            return VideoAction.Unknown;
        }
    }
}
