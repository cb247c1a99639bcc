namespace MilestonePlugin.Helpers
{
    /// <summary>
    /// Encapsulates a method that does not return any values as the result of execution, but has a resulting out parameter
    /// </summary>
    /// <typeparam name="T">Type of the param the method encapsulates</typeparam>
    /// <param name="obj">The resulting out value</param>
    public delegate void ActionOut<T>(out T obj);
}
