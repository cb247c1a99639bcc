/*
 * Describes a credential to modify by its ID, with two independent flags that mark it as host
 * activated or as a template.
 */
namespace VelocityDoorGroups.FunctionGroups
{
    internal class ModifyCredential
    {

        private int _CredentialID;
        private bool _IsHostActivated;
        private bool _IsTemplate;

        /// <summary>
        /// CredentialID starts at zero and both flags start false until assigned.
        /// </summary>
        public ModifyCredential()
        {

        }

        public int CredentialID
        {
            get { return _CredentialID; }
            set { _CredentialID = value; }
        }

        public bool IsHostActivated
        {
            get { return _IsHostActivated; }
            set { _IsHostActivated = value; }
        }

        public bool IsTemplate
        {
            get { return _IsTemplate; }
            set { _IsTemplate = value; }
        }
    }
}
