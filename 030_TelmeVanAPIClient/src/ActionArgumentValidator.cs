namespace TelmeVan.APIClient
{
  using System;
  using System.ComponentModel;
  using System.Linq;
  using System.Text;

  using TelmeVan.API.Enums;
  using TelmeVan.API.Objects;

  /// <summary>
  /// Each public check returns true or throws, except that a command value not listed in a switch
  /// returns false without throwing.
  /// </summary>
  internal static class ActionArgumentValidator
  {
    /// <summary>
    /// Throws unless node.NamespaceId matches one of validNamespaces. It never returns false, so
    /// callers can use it directly as an if condition.
    /// </summary>
    [Localizable(false)]
    private static bool ValidateNode(Node node, params int[] validNamespaces)
    {
      // Precondition assertion
      if (node == null)
      {
        throw new ArgumentNullException("node");
      }

      // Validate parameter
      if (!validNamespaces.ToList().Contains(node.NamespaceId))
      {
        // The message lists every allowed type so that callers can see which node kinds the
        // command accepts.
        StringBuilder message = new StringBuilder();
        message.AppendLine("The node must one of the following types");
        message.AppendLine();
        foreach (int validNamespace in validNamespaces.ToList())
        {
          // Each namespace id is cast to AccessObjectType to get a readable name. An id with no
          // matching member prints as its number.
          AccessObjectType accessObjectType = (AccessObjectType)validNamespace;
          message.AppendLine(accessObjectType.ToString());
        }

        throw new ArgumentException(message.ToString());
      }

      return true;
    }

    /// <summary>
    /// Validate that the Node is a valid Monitor Point Mask Node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateMonitorPointMask(Node node)
    {
      // Precondition assertion
      return ValidateNode(
        node, (int)AccessObjectType.Monitor, (int)AccessObjectType.MonitorPointGroup);
    }

    /// <summary>
    /// Validates that the contol point node, and command values are valid 
    /// </summary>
    /// <param name="node">Node containing control point</param>
    /// <param name="command">Command to validate</param>
    /// <param name="pulseOnTime">Pulse on time to validate</param>
    /// <param name="pulseOffTime">Pulse off time to validate</param>
    /// <param name="pulseCount">Pulse count to validate</param>
    /// <returns>True</returns>
    [Localizable(false)]
    public static bool ValidateControlPoint(
      Node node,
      ControlPointCommand command,
      int pulseOnTime,
      int pulseOffTime,
      int pulseCount)
    {
      // Parameter validation
      bool result = false;
      // The node type is checked before the command, so a wrong node type is reported even when
      // the pulse values are also out of range.
      if (ValidateNode(node, (int)AccessObjectType.Controlpoint, (int)AccessObjectType.ControlPointGroup))
      {
        // Off and On ignore all three pulse arguments. A command value not listed here leaves
        // result false.
        switch (command)
        {
          case ControlPointCommand.Off:
          case ControlPointCommand.On:
            result = true;
            break;

          case ControlPointCommand.Pulse:
            // A single pulse uses only pulseOnTime, limited to the Int16 range. pulseOffTime and
            // pulseCount are not checked here.
            if (pulseOnTime < 0 || pulseOnTime > short.MaxValue)
            {
              throw new ArgumentOutOfRangeException("pulseOnTime", @"Valid range is 0 through 32767 for a Single Pulse command");
            }

            result = true;
            break;

          case ControlPointCommand.RepeatingPulse:
            // A repeating pulse limits all three values to one byte each (0 to 255). Zero is
            // accepted for each of them.
            if (pulseOnTime < 0 || pulseOnTime > 255)
            {
              throw new ArgumentOutOfRangeException("pulseOnTime", @"Valid range is 0 through 255 for a Repeating Pulse command");
            }

            if (pulseOffTime < 0 || pulseOffTime > 255)
            {
              throw new ArgumentOutOfRangeException("pulseOffTime", @"Valid range is 0 through 255 for a Repeating Pulse command");
            }

            // The checks run in the order on time, off time, then count, so only the first bad
            // argument is reported.
            if (pulseCount < 0 || pulseCount > 255)
            {
              throw new ArgumentOutOfRangeException("pulseCount", @"Valid range is 0 through 255 for a Repeating Pulse command");
            }

            result = true;
            break;
        }
      }

      return result;
    }

    /// <summary>
    /// Validates that the access area and commmand values are valid and will work, versus, set to garbage values randomly
    /// </summary>
    /// <param name="node">Area node to validate</param>
    /// <param name="command">Command to validate</param>
    /// <param name="occupancy">Occupancy to validate</param>
    /// <returns>True</returns>
    [Localizable(false)]
    public static bool ValidateAccessAreaControl(Node node, AreaSetCommand command, int occupancy)
    {
      // Parameter validation
      bool result = false;
      // Only a single access area node is accepted here, not an area group.
      if (ValidateNode(node, (int)AccessObjectType.AccessArea))
      {
        switch (command)
        {
          // These commands ignore occupancy, so any value, including a negative one, passes.
          case AreaSetCommand.Off:
          case AreaSetCommand.On:
          case AreaSetCommand.APBOff:
          case AreaSetCommand.APBOn:
          case AreaSetCommand.Trace:
            result = true;
            break;
          // SetOccupancy and SoftAPB both use occupancy. Any non-negative int passes, and there is
          // no upper bound beyond int.MaxValue.
          case AreaSetCommand.SetOccupancy:
          case AreaSetCommand.SoftAPB:
            if (occupancy < 0)
            {
              throw new ArgumentOutOfRangeException("occupancy", @"valid range is 0 through 2147483647");
            }

            result = true;
            break;
        }
      }

      return result;
    }

    /// <summary>
    /// Validates that the access area and cardnumber are valid and will work, versus, set to garbage values randomly
    /// </summary>
    /// <param name="node">Area node to validate</param>
    /// <param name="cardNumber">CardNumber to validate</param>
    /// <returns>True</returns>
    [Localizable(false)]
    public static bool ValidateApbFreePass(Node node, long cardNumber)
    {
      // Parameter validation
      bool result = false;
      if (ValidateNode(node, (int)AccessObjectType.AccessArea))
      {
        // A value of -1 is accepted along with every value of 0 or greater. Only -2 and lower are
        // rejected.
        if (cardNumber < -1)
        {
          throw new ArgumentOutOfRangeException("cardNumber", @"Card Number must be 0 or greater");
        }

        result = true;
      }

      return result;
    }

    /// <summary>
    /// Validates that the node is a valid ACR Mode Control Node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateAcrModeControl(Node node)
    {
      // Precondition assertion
      return ValidateNode(
        node, 
        (int)AccessObjectType.IDReader, 
        (int)AccessObjectType.IDReader2, 
        (int)AccessObjectType.Reader2A, 
        (int)AccessObjectType.Reader2B, 
        (int)AccessObjectType.KeypadReader,
        (int)AccessObjectType.IO8ReaderModule,
        (int)AccessObjectType.IO8ReaderModuleA,
        (int)AccessObjectType.AccessControlReaderGroup,
        (int)AccessObjectType.OnBoardCardReaderGroup);
    }

    /// <summary>
    /// Validates that the node, strike time, held open time, and pre-alarm time are valid
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <param name="strikeTime">Strike time to validate</param>
    /// <param name="heldOpenTime">Held open time to validate</param>
    /// <param name="preAlarmTime">Pre-alarm time to validate</param>
    /// <returns>True</returns>
    [Localizable(false)]
    public static bool ValidateAcrMomentaryUnlock(Node node, int strikeTime, int heldOpenTime, int preAlarmTime)
    {
      // Parameter validation
      bool result = false;
      // The readers accepted for momentary unlock include KeyPadGroup but not
      // AccessControlReaderGroup, so this list is not the same as the one used for mode control.
      if (ValidateNode(node,
      (int)AccessObjectType.IDReader, 
      (int)AccessObjectType.IDReader2,
      (int)AccessObjectType.Reader2A, 
      (int)AccessObjectType.Reader2B,
      (int)AccessObjectType.KeypadReader,
      (int)AccessObjectType.IO8ReaderModule,
      (int)AccessObjectType.KeyPadGroup,
      (int)AccessObjectType.IO8ReaderModuleA,
      (int)AccessObjectType.OnBoardCardReaderGroup))
      {
        // Strike time is limited to one byte, while the held open and pre-alarm times may go up to
        // 32767.
        if (strikeTime < 0 || strikeTime > 255)
        {
          throw new ArgumentOutOfRangeException("strikeTime", @"Valid range is 0 through 255");
        }

        // The held open and pre-alarm values are checked on their own. Neither is compared with
        // the other.
        if (heldOpenTime < 0 || heldOpenTime > short.MaxValue)
        {
          throw new ArgumentOutOfRangeException("heldOpenTime", @"Valid range is 0 through 32767");
        }

        if (preAlarmTime < 0 || preAlarmTime > short.MaxValue)
        {
          throw new ArgumentOutOfRangeException("preAlarmTime", @"Valid range is 0 through 32767");
        }

        result = true;
      }

      return result;
    }

    /// <summary>
    /// Validates that the node is a valid Momentary Unlock Abort Node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateMomentaryUnlockAbort(Node node)
    {
      // Precondition assertion
      return ValidateNode(
      node,
      (int)AccessObjectType.IDReader,
      (int)AccessObjectType.IDReader2,
      (int)AccessObjectType.Reader2A,
      (int)AccessObjectType.Reader2B);
    }

    /// <summary>
    /// Validates that the node is a valid forced open mask node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateForcedOpenMask(Node node)
    {
      // Precondition assertion
      return ValidateNode(
        node, (int)AccessObjectType.IDReader, (int)AccessObjectType.Reader2A);
    }

    /// <summary>
    /// Validates that the node is a valid held open mask node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateHeldOpenMask(Node node)
    {
      // Precondition assertion
      return ValidateNode(
        node, (int)AccessObjectType.IDReader, (int)AccessObjectType.Reader2A);
    }

    /// <summary>
    /// Validates that the node is a valid arm disarm node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <returns>True</returns>
    public static bool ValidateArmDisarmMonitorPointGroup(Node node)
    {
      // Precondition assertion
      return ValidateNode(
        node, 
        (int)AccessObjectType.AlarmPriorityGroup, 
        (int)AccessObjectType.SiteConsoleMonitorGroup,
        (int)AccessObjectType.ResponseEntityMonitor);
    }

    /// <summary>
    /// Validates that the node is a valid Led Mode Node
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <param name="ledMode">Led Mode to validate</param>
    /// <returns>True</returns>
    [Localizable(false)]
    public static bool ValidateReaderLedMode(Node node, LedMode ledMode)
    {
      // Parameter validation
      bool result = false;
      if (ValidateNode(
        node,
        (int)AccessObjectType.IDReader,
        (int)AccessObjectType.IDReader2,
        (int)AccessObjectType.Reader2A,
        (int)AccessObjectType.Reader2B))
      {
        // LedMode.Empty is the only value rejected, so any other value, including an undefined one
        // cast from an int, passes.
        if (ledMode == LedMode.Empty)
        {
          throw new ArgumentException(@"ledMode must be a valid LedMode enum value");
        }

        result = true;
      }

      return result;
    }

    /// <summary>
    /// Validates that the node, and command are valid time zone command arguments
    /// </summary>
    /// <param name="node">Node to validate</param>
    /// <param name="command">Command to validate</param>
    /// <returns>True</returns>
    public static bool ValidateTimeZoneControl(Node node, TimeZoneCommand command)
    {
      // Parameter validation
      bool result = false;
      // The node type is checked before command, so a wrong node with a null command throws
      // ArgumentException, not ArgumentNullException.
      if (ValidateNode(node, (int)AccessObjectType.TimeZone))
      {
        if (command == null)
        {
          throw new ArgumentNullException("command");
        }

        result = true;
      }

      return result;
    }
  }
}
