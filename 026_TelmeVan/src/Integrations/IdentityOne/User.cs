namespace TelmeVan.Integrations.IdentityOne
{
    using System;
    using System.ComponentModel;
    using System.IO;
    using System.Xml;
    using System.Xml.Serialization;

    /// <summary>
    /// Public fields serialize as XML elements under a "User" root. Renaming a field changes the
    /// file the enrollment client reads.
    /// </summary>
    public class User
    {
        public string FirstName;
        public string MiddleName;
        public string LastName;
        public string UserGroup;
        public string EmployeeID;
        public string ExternalSystemID;
        public string DOB;
        public string JobTitle;
        public string Comments;
        public string Image;          // base64 encoded string
        public string WiegandUserValue1;
        public string WiegandUserValue2;
        public string WiegandUserValue3;
        public string WiegandUserValue4;
        public string WiegandUserValue5;
        public string WiegandUserValue6;
        public string WiegandUserValue7;
        public string WiegandUserValue8;
        public string WiegandUserValue9;
        public string WiegandUserValue10;

        /// <summary>
        /// Saves this object to the specified file.
        /// </summary>
        /// <param name="filename">File name to persist to.</param>
        public void SaveToFile(string filename)
        {
            // FileMode.Create truncates any existing file with this name.
            using (FileStream fs = File.Open(filename, FileMode.Create))
            {
                XmlSerializer xmlSerializer = new XmlSerializer(this.GetType());
                xmlSerializer.Serialize(fs, this);
            }
        }

        /// <summary>
        /// Launches the 1:N enrollment client with the current user.
        /// </summary>
        /// <returns>The program's exit code.</returns>
        public int LaunchEmbeddedEnrollmentClient()
        {
            return Helper.LaunchEmbeddedEnrollmentClient(this);
        }

        /// <summary>
        /// Loads a user object from the specified file.
        /// </summary>
        /// <param name="filename">The file name to load user data from.</param>
        /// <returns>The loaded user, or null if loading failed.</returns>
        [Localizable(false)]
        public static User LoadFromFile(string filename)
        {
            // An empty name also raises ArgumentNullException, not ArgumentException.
            if (string.IsNullOrEmpty(filename))
            {
                throw new ArgumentNullException("filename");
            }

            if (!File.Exists(filename))
            {
                throw new FileNotFoundException("filename not found");
            }

            // DTDs are skipped and no XmlResolver is set, so external resources are not fetched
            // while reading.
            using (FileStream fs = File.OpenRead(filename))
            using (XmlReader reader = XmlReader.Create(fs, new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }))
            {
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(User));

                // Malformed XML throws InvalidOperationException from Deserialize rather than
                // returning null.
                var result = xmlSerializer.Deserialize(reader) as User;

                return result;
            }
        }
    }
}
