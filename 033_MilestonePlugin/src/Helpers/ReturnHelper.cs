namespace MilestonePlugin.Helpers
{
    public static class ReturnHelper
    {
        /// <summary>
        /// Returns the out.
        /// </summary>
        /// <typeparam name="T">return type</typeparam>
        /// <param name="method">The method.</param>
        /// <returns>T.</returns>
        public static T ReturnOut<T>(this ActionOut<T> method)
        {
            T value;
            method(out value);
            return value;
        }
    }
}
