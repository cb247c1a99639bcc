using System;
using System.ComponentModel;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.Entities
{
    /// <summary>
    /// This class is used internally by the Mercury API class to return command tags
    /// and results to the system.
    /// </summary>
    [Serializable]
    public class APICmdResponse
    {
        /// <summary>
        /// Array of tags for all the commands that this set of API Commands generated.
        /// </summary>
        private UInt64[] _nCmdTags;

        /// <summary>
        /// Whether the Mercury API was able to succeed in sending the command(s)
        /// and recieving the tag numbers back.
        /// </summary>
        private Boolean _bAPISuccess;

        /// <summary>
        /// Reason the post failed (see audit for details).
        /// </summary>
        private PostErrors _postErrorReason;

        #region constructors

        /// <summary>
        /// Basic APICmdResponse constructor.
        /// </summary>
        public APICmdResponse()
            : this(false, new UInt64[0])
        {
        }

        /// <summary>
        /// APICmdResponse constructor.
        /// </summary>
        /// <param name="apiSuccess">Boolean the command succeeded.</param>
        /// <param name="tagNumbers">Command tags.</param>
        public APICmdResponse(Boolean apiSuccess, UInt64[] tagNumbers)
            : this(apiSuccess, tagNumbers, PostErrors.Default)
        {
        } // APICmdResponse(Boolean, UInt64[])

        /// <summary>
        /// APICmdResponse constructor.
        /// </summary>
        /// <param name="apiSuccess">Boolean the command succeeded.</param>
        /// <param name="tagNumbers">Command tags.</param>
        /// <param name="nakReason">Reason the command failed.</param>
        [Localizable(false)]
        public APICmdResponse(Boolean apiSuccess, UInt64[] tagNumbers, PostErrors nakReason)
        {
            // Stores the references as given. The tag array is not copied, so a caller that
            // changes it later changes this response too.
            try
            {
                this.Success = apiSuccess;
                // A null array is accepted here. The parameterless constructor uses an empty array
                // instead.
                this.CommandTags = tagNumbers;
                // The two-argument constructor passes PostErrors.Default, so a reason is only
                // meaningful when Success is false.
                this.ReasonForFailedPost = nakReason;
            } // try
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            } // catch
        } // APICmdResponse(Boolean, UInt64[], PostErrors)
        #endregion   // constructors

        /// <summary>
        /// This property gets and sets the command tags.
        /// </summary>
        public UInt64[] CommandTags
        {
            get { return this._nCmdTags; }
            set { this._nCmdTags = value; }
        } // CommandTags

        /// <summary>
        /// This property gets and sets the success flag.
        /// </summary>
        public Boolean Success
        {
            get { return this._bAPISuccess; }
            set { this._bAPISuccess = value; }
        } // Success

        /// <summary>
        /// This property gets and sets teh reason the Post to the Mercury API failed.
        /// </summary>
        public PostErrors ReasonForFailedPost
        {
            get { return this._postErrorReason; }
            set { this._postErrorReason = value; }
        } // ReasonForFailedPost
    }
}
