/*
 * Collects the outcome of one action run over several named items and turns it into a summary.
 * Each item is recorded as succeeded, or as failed together with its exception. GetResult builds a
 * one-line description. Only when something failed does it also build an
 * ExceptionCollectionException holding every recorded exception.
 */
using System;
using System.Collections.Generic;
using System.Text;
using TelmeVan.Collections;
using TelmeVan.Text;

namespace TelmeVan.Common.Helpers
{
    [Serializable]
    public class ExceptionableActionGroup
    {
        /// <summary>
        /// AddFailed adds failed names and exceptions together, so entries at the same index belong
        /// to the same item.
        /// </summary>
        private readonly List<string> _failedNames = new List<string>();
        private readonly List<string> _succeededNames = new List<string>();

        private readonly List<Exception> _exceptions = new List<Exception>();

        public string ActionDescription;

        public ExceptionableActionGroup([System.ComponentModel.Localizable(false)] string actionDescription)
        {
            ActionDescription = actionDescription;
        }

        /// <summary>
        /// An item counts as failed exactly when it carries an exception.
        /// </summary>
        public void Add(ExceptionableActionItem item)
        {
            if (item.Exception != null)
            {
                AddFailed(item.ItemName, item.Exception);
            }
            else
            {
                AddSucceeded(item.ItemName);
            }
        }

        public void AddSucceeded(string succeededItemName)
        {
            _succeededNames.Add(succeededItemName);
        }

        public void AddFailed(string failedItemName, Exception failedItemException)
        {
            _failedNames.Add(failedItemName);
            _exceptions.Add(failedItemException);
        }

        [System.ComponentModel.Localizable(false)]
        public ExceptionableActionGroupResult GetResult()
        {
            ExceptionableActionGroupResult result = new ExceptionableActionGroupResult();

            StringBuilder strb = new StringBuilder();
            // The description is the action text, then the succeeded names, then the failed names.
            // Each list goes to TextHelper.Delimit with a comma, and its heading is left out when
            // the list is empty. With nothing recorded, the description is just the action text.
            strb.Append(this.ActionDescription);
            if (_succeededNames.Count > 0)
            {
                strb.Append(" SUCCEEDED for: ");
                strb.Append(TextHelper.Instance.Delimit(_succeededNames, ","));
            }
            if (_failedNames.Count > 0)
            {
                strb.Append(" FAILED for: ");
                strb.Append(TextHelper.Instance.Delimit(_failedNames, ","));
            }

            result.Description = strb.ToString();

            if (_exceptions.Count > 0)
            {
                // Exception stays null when nothing failed, so callers can test it to see whether
                // the whole group succeeded.
                result.Exception = new ExceptionCollectionException(result.Description, _exceptions);
            }
            return result;
        }
    }

    [Serializable]
    public class ExceptionableActionItem
    {
        public string ItemName;
        public Exception Exception;

        public ExceptionableActionItem(string itemName, Exception ex)
        {
            ItemName = itemName;
            Exception = ex;
        }

        /// <summary>
        /// Creates an item with no exception, which GetResult counts as a success.
        /// </summary>
        public ExceptionableActionItem(string itemName)
            : this(itemName, null)
        { }
    }

    public class ExceptionableActionGroupResult
    {
        public string Description;
        public ExceptionCollectionException Exception;

        public ExceptionableActionGroupResult()
            : this(null, null)
        {
        }

        public ExceptionableActionGroupResult(string description, ExceptionCollectionException exception)
        {
            Description = description;
            Exception = exception;
        }
    }
}
