using System;
using System.Threading.Tasks;

namespace Honeywell.ProWatch.DataService
{
    public static class TaskExtensions
    {
        /// <summary>
        /// Runs the task without awaiting it; an exception it ends with goes to onException.
        /// </summary>
        public static async void SafeFireAndForget(this Task task, bool continueOnCapturedContext, Action<Exception> onException)
        {
            try
            {
                await task.ConfigureAwait(continueOnCapturedContext);
            }
            catch (Exception ex)
            {
                onException?.Invoke(ex);
            }
        }
    }
}
