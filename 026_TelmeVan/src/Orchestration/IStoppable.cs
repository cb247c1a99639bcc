/*
 * Read-only IsStopped flag; unlike ICancelable, callers cannot set it through this interface.
 */
namespace TelmeVan.Orchestration
{
    public interface IStoppable
    {
        bool IsStopped { get; }
    }
}
