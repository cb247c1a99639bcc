/*
 * Exposes a read-write Cancel flag on the implementing object.
 */
namespace TelmeVan.Orchestration
{
    public interface ICancelable
    {
        bool Cancel { get; set; }
    }
}
