/*
 * Carries three integer IDs together: a function group, an extension of it, and a function within
 * that extension. The class keeps no relation between the three, and callers fill each one through
 * its setter.
 */
namespace VelocityDoorGroups.FunctionGroups
{
    class FunctionGroup
    {

        private int _FunctionGroupID;
        private int _FunctionGroupExtensionID;
        private int _FunctionGroupExtensionFunctionID;

        /// <summary>
        /// All three IDs start at zero, so zero cannot be told apart from an ID that was never set.
        /// </summary>
        public FunctionGroup()
        {

        }

        public int FunctionGroupID
        {
            get
            {
                return _FunctionGroupID;
            }
            set
            {
                _FunctionGroupID = value;
            }
        }

        public int FunctionGroupExtensionID
        {
            get
            {
                return _FunctionGroupExtensionID;
            }
            set
            {
                _FunctionGroupExtensionID = value;
            }
        }

        /// <summary>
        /// Read and written on its own, with no link enforced to FunctionGroupExtensionID.
        /// </summary>
        public int FunctionGroupExtensionFunctionID
        {
            get
            {
                return _FunctionGroupExtensionFunctionID;
            }
            set
            {
                _FunctionGroupExtensionFunctionID = value;
            }
        }

    }
}
