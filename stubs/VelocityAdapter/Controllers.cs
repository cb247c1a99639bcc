// Stand-in for the controller and command-set types of the outside Velocity client SDK
// (VelocityAdapter.Controllers, VelocityAdapter.CommandSets): a controller holds the command sets
// that a transaction sends to it.
using System.Collections;

namespace VelocityAdapter.Controllers
{
    public interface IController
    {
        IList CommandSets { get; }
    }

    internal class Controller : IController
    {
        public Controller(int iControllerID)
        {
            ControllerID = iControllerID;
        }

        public int ControllerID { get; private set; }
        public IList CommandSets { get; } = new ArrayList();
    }
}

namespace VelocityAdapter.CommandSets
{
    public interface ICommandSet
    {
        string CommandSetID { get; set; }
        string DeviceType { get; set; }
    }

    internal class CommandSet : ICommandSet
    {
        public string CommandSetID { get; set; }
        public string DeviceType { get; set; }
    }
}
