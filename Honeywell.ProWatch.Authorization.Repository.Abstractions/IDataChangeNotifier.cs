using System.Threading.Tasks;

namespace Honeywell.ProWatch.Authorization.Repository.Abstractions
{
    /// <summary>
    /// Sends changed data of an entity, or an error, on to the clients.
    /// </summary>
    public interface IDataChangeNotifier
    {
        Task NotifyDataChange(string entityName, object payload);
        void NotifyError(string message);
    }
}
