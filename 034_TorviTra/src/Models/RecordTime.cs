/*
 * Holds one integer record time tied to an XML element name, either defaulted to 30 or read from a
 * child of a parent element and clamped into the 0 to 100 range. The XML constructor goes through
 * Parse and FixValue, every write to Value passes through Validate, and ToXml writes the value
 * back under the same element name.
 */
using System;
using System.Xml.Linq;
using TorviTra.RestClient;

namespace TorviTra.Models
{
    public class RecordTime
    {
    #region Constants

        public const int
            DefaultRecordTime = 30,
            MinRecordTime = 0,
            MaxRecordTime = 100;

    #endregion

    #region Constructors

        public RecordTime(string elementName)
        {
            // A null or empty name is rejected because ToXml and Parse both use it as the element
            // name.
            if (String.IsNullOrEmpty(elementName))
            {
                throw new ArgumentException("elementName");
            }
            ElementName = elementName;

            Value = DefaultRecordTime;
        }

        public RecordTime(XElement parentElement, string elementName)
        {
            if (parentElement == null)
            {
                throw new ArgumentNullException("parentElement");
            }
            if (String.IsNullOrEmpty(elementName))
            {
                throw new ArgumentException("elementName");
            }
            // Parse reads ElementName, so it must be set before the value is parsed.
            ElementName = elementName;

            Value = Parse(parentElement);
        }

    #endregion

    #region Properties

        public string ElementName { get; }

        private int _value;

        public int Value
        {
            get
            {
                return _value;
            }
            set
            {
                if (Validate(value))
                {
                    _value = value;
                }
            }
        }
        
    #endregion

    #region Methods

        public static bool Validate(string value)
        {
            if (String.IsNullOrEmpty(value))
            {
                // Empty string is not a problem. It's optional
                return true;
            }

            int number;
            // Non-numeric text such as "12a" throws instead of returning false, while "45" passes
            // on to the integer check.
            if (!int.TryParse(value, out number))
            {
                throw new ArgumentException("Record time must be numeric.");
            }

            return Validate(number);
        }

        public static bool Validate(int value)
        {
            return true;
        }
        
        // Serialize
        public XElement ToXml()
        {
            // Produces an element named by ElementName holding the number, e.g. 30, in the shape
            // Parse reads back.
            return new XElement(ElementName, Value);
        }

        public override string ToString()
        {
            return Value.ToString();
        }

    #endregion

    #region Helper Methods

        // Deserialize
        private int Parse(XElement parentElement)
        {
            int resultValue;
            // A missing child makes the ?. yield null, so TryParse fails and the default 30 is
            // used; text like "abc" also gives 30.
            if (int.TryParse(parentElement.Element(ElementName)?.Value, out resultValue))
            {
                return FixValue(resultValue);
            }
            return DefaultRecordTime;
        }

	    private static int FixValue(int originalValue)
	    {
	        // Clamps into range: -5 becomes 0, 150 becomes 100, and 42 stays 42.
	        if (originalValue < MinRecordTime)
	        {
	            return MinRecordTime;
	        }
	        else if (originalValue > MaxRecordTime)
	        {
	            return MaxRecordTime;
	        }
	        else
	        {
	            return originalValue;
	        }
	    }

        #endregion
    }
}
