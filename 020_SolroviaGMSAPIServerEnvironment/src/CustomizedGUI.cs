/*
 * Answers GUI customization queries as a MarshalByRefObject, so callers in another application
 * domain use it through a proxy; field texts come from the cardholder database.
 */
using System;

using Solrovia.GMS_API.Database;

namespace Solrovia.GMS_API.ServerEnvironment
{
    public class CustomizedGUI : MarshalByRefObject
    {      
        public string[] GetListOfUserDefinedFields()
        {
            return CardholderUserDefinedFields.GetListOfTexts();
        }
        /// <summary>
        /// Both visibility flags below always return true and read no configuration.
        /// </summary>
        public bool ShowGagControls()
        {
            return true;
        }
        public bool ShowAltControls()
        {
            return true;
        }
    }
}
