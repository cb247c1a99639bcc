namespace TelmeVan.Access.Common;

public enum ControlPointCommands : short
{
    /// <summary>
    /// Codes start at 1, so a value of 0 is no command.
    /// </summary>
    Off = 1,
    On = 2,
    SinglePulse = 3,
    RepeatingPulse = 4,

    // The names the access UI's group commands use for the commands above.
    CommandTurnOff = Off,
    CommandTurnOn = On,
    CommandPulse = SinglePulse
}
