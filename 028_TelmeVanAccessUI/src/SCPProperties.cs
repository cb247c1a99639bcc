/*
 * Provides the properties dialog for a controller panel (SCP), which it keeps as both
 * `_AccessObject` and `_controller`. Helpers read lookup data from the system database through
 * stored procedures, split a comm string into IP and port text, and map a controller type to its
 * on-board I/O board type. Other helpers add or remove I/O boards in `_controller.SCPSios`, clear
 * reader links on doors and elevators, and show or hide tabs and fields for the controller type,
 * addressing mode and channel. `SetUiVisibilityForRalvaria` reads `_channelCommType`, which
 * `ReadParentChannelType` sets, so the channel should be read first for the comm-string fields to
 * match it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.BusinessObject;
using TelmeVan.Business;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Scheduling.UI;
using TelmeVan.Security;

namespace TelmeVan.AccessUI
{
  public partial class SCPProperties: PropertiesBase
  {
    [Localizable(false)]
    public SCPProperties(SCP panel)
    {
      InitializeComponent();
      _AccessObject = panel;
      _controller = panel;
      _helpProvider.HelpNamespace = String.Format("{0}\\{1}\\{2}", Application.StartupPath, Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
    }

    [Localizable(false)]
    public SCPProperties(SCP panel, bool isEditMode)
    {
      InitializeComponent();
      _AccessObject = panel;
      _controller = panel;
      _helpProvider.HelpNamespace = String.Format("{0}\\{1}\\{2}", Application.StartupPath, Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
      IsEditMode = isEditMode;
    }

    /// <summary>
    /// Runs ID_SCPMemoryLookup for one SCP type, passed as a smallint, and fills a new DataSet with
    /// every result table. On failure the error is traced and wrapped in a ReadDataException, which
    /// is thrown only when the exception handler returns true; otherwise null is returned.
    /// </summary>
    private static DataSet LoadMemoryCombo(int scpTypeId)
    {
      DataSet dataSet = null;
      try
      {
        SqlConnection sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr);
        sqlConnection.Open();
        SqlDataAdapter da;
        using (var cmd = new SqlCommand("ID_SCPMemoryLookup", sqlConnection))
        {
          cmd.CommandType = CommandType.StoredProcedure;
          SqlParameter sqlParam = new SqlParameter("@SCPType_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(sqlParam, scpTypeId);
          cmd.Parameters.Add(sqlParam);

          da = new SqlDataAdapter(cmd);
        }

        dataSet = new DataSet();
        // Fill runs on the connection opened above.
        da.Fill(dataSet);

        da.Dispose();
        sqlConnection.Close();
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        var ex2 = new ReadDataException(
          ex,
          "Failed to read information for stored procedure {0}.",
          new object[]
              {
                "ID_SCPMemoryLookup"
              });

        if (AppContext.One.ExHandler.Handle(ex2))
        {
          throw ex2;
        }
      }
      // Null here means the read failed and the handler chose not to rethrow, so callers must
      // handle null.
      return dataSet;
    }

    /// <summary>
    /// Reads the controller's own channel, found by site id and channel id, and stores its
    /// CommType_ID in `_channelCommType`. If no row comes back, the field keeps its previous value.
    /// Failures follow the same trace, wrap and conditional rethrow pattern as `LoadMemoryCombo`.
    /// </summary>
    private void ReadParentChannelType()
    {
      try
      {
        using (SqlConnection sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {
          using (var sqlCommand = new SqlCommand("ID_ChannelRead", sqlConnection))
          {
            sqlCommand.CommandType = CommandType.StoredProcedure;
            SqlParameter sqlParam = new SqlParameter("@SITE_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(sqlParam, _controller.SiteId);
            sqlCommand.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@Channel_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(sqlParam, _controller.ChannelId);
            sqlCommand.Parameters.Add(sqlParam);

            sqlConnection.Open();
            using (var reader = sqlCommand.ExecuteReader())
            {
              if (reader.Read())
              {
                _channelCommType = (CommType)SqlParamHelper.GetInt(reader[Common.SQL.Col.CommType_ID]);
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        var dex = new ReadDataException(
          ex,
          Access.Common.Constant.ExceptionFailAccessBoRead,
          new object[] { GetType().Name });

        if (AppContext.One.ExHandler.Handle(dex))
        {
          throw dex;
        }
      }
    }

    private static void GetIpAddressAndPort(string commString, out string ip, out string port)
    {
      ip = String.Empty;
      int last = commString.LastIndexOf(".", StringComparison.Ordinal);
      if (last != -1)
      {
        string firstPart = commString.Substring(0, last);
        string[] values = firstPart.Split('.');
        foreach (var t in values)
        {
          if (t.Length == 3)
          {
            ip += t;
          }
          else if (t.Length == 2)
          {
            ip += t.PadLeft(3, ' ');
          }
          else
          {
            // PadLeft never truncates, so a segment longer than three characters is appended
            // whole.
            ip += t.PadLeft(3, ' ');
          }
        }
        port = commString.Substring(last + 1, commString.Length - last - 1);
      }
      else
      {
        port = DefaultPortNumber;
      }
    }

    /// <summary>
    /// Removes boards of the given type from the controller's collection and deletes each one. With
    /// breakAfterOne only the first match goes. A null type does nothing.
    /// </summary>
    private void DeleteIoBoardForController(SIOType? sioType, bool breakAfterOne)
    {
      if (sioType == null)
        return;

      List<SIO> sios = new List<SIO>();
      foreach (SIO sioCurrent in _controller.SCPSios)
      {
        if ((short)sioCurrent.SIOType_ID == (int)sioType)
        {
          sios.Add(sioCurrent);
          if (breakAfterOne)
            break;
        }
      }

      // Matches are gathered first and removed afterwards, so the collection is not changed while
      // it is being enumerated.
      sios.ForEach(delegate(SIO sioToDelete)
        {
          _controller.SCPSios.Remove(sioToDelete);
          sioToDelete.Delete();
        });
    }

    /// <summary>
    /// Returns false for a null type, and also when no board in the controller's collection has
    /// that type.
    /// </summary>
    private bool DoesIoBoardTypeExist(SIOType? sioType)
    {
      return sioType != null
             && _controller.SCPSios.Cast<SIO>().Any(sioCurrent => (short)sioCurrent.SIOType_ID == (int)sioType);
    }

    /// <summary>
    /// Returns null for any controller type that has no on-board I/O board, which the delete and
    /// exists helpers above then treat as a no-op or false.
    /// </summary>
    private static SIOType? GetOnBoardSioType(ScpType scpType)
    {
      switch (scpType)
      {
        case ScpType.R16:
        case ScpType.P16ForThirdpart:
          return SIOType.SIO_ON_BOARD_16_READER;
        case ScpType.PCX:
        case ScpType.PCX_TWOFORONE:
          return SIOType.SIO_ON_BOARD;
        case ScpType.POE_ONE_DOOR_CONTROLLER:
          return SIOType.SIO_POE_ONE_DOOR_READER_BOARD;
        case ScpType.EXPANSION_READER_BOARD:
          return SIOType.SIO_EXPANSION_READER_BOARD;
        default:
          return null;
      }
    }

    private SIOType? GetOnBoardSioType()
    {
      return GetOnBoardSioType((ScpType)_controller.SCPType);
    }

    /// <summary>
    /// Adds one row per IP range, with start and end as text. The third, button column shows its
    /// column text, so `BuildIpAddressRangeGridView` must have run first. The row Tag holds the
    /// range object so a row can be traced back to its range.
    /// </summary>
    private void PopulateIpAddressRangeGridView()
    {
      foreach (IpAddressRange range in _controller.IpRanges)
      {
        List<object> rowData = new List<object>();
        rowData.Add(
          range.StartAddress.ToString());
        rowData.Add(
          range.EndAddress.ToString());
        int rowIndex = _dataGridViewIpRanges.Rows.Add(rowData.ToArray());
        _dataGridViewIpRanges.Rows[rowIndex].Tag = range;
      }
    }

    /// <summary>
    /// Creates the start, end and remove columns. Start is fixed at 235 pixels, end fills the
    /// remaining width, and the remove button is 75 pixels and not resizable.
    /// UseColumnTextForButtonValue shows the same "remove" text in every row.
    /// </summary>
    private void BuildIpAddressRangeGridView()
    {
      _dataGridViewTextBoxStartAddress = new DataGridViewTextBoxColumn
      {
        HeaderText = ResUI.ScpDataGridViewIpRangeStartAddress,
        SortMode = DataGridViewColumnSortMode.NotSortable,
        Width = 235,
        ReadOnly = true
      };

      _dataGridViewTextBoxEndAddress = new DataGridViewTextBoxColumn
      {
        HeaderText = ResUI.ScpDataGridViewIpRangeEndAddress,
        SortMode = DataGridViewColumnSortMode.NotSortable,
        ReadOnly = true,
        AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

      };

      _dataGridViewButtonRemoveRange = new DataGridViewButtonColumn
      {
        HeaderText = ResUI.ScpDataGridViewIpRangeRemove,
        Text = ResUI.ScpDataGridViewIpRangeRemove,
        UseColumnTextForButtonValue = true,
        SortMode = DataGridViewColumnSortMode.NotSortable,
        Width = 75,
        Resizable = DataGridViewTriState.False
      };

      _dataGridViewIpRanges.Columns.Add(_dataGridViewTextBoxStartAddress);
      _dataGridViewIpRanges.Columns.Add(_dataGridViewTextBoxEndAddress);
      _dataGridViewIpRanges.Columns.Add(_dataGridViewButtonRemoveRange);
    }

    /// <summary>
    /// Uses the reader at index 1 of the board's Readers. It returns the first door, or failing
    /// that the first elevator, whose primary or alternate reader id matches. Returns null when the
    /// board is null or nothing matches.
    /// </summary>
    private ACR FindAcrUsingReaderPort(SIO onboardIo)
    {
      ACR acr = null;
      if (onboardIo != null)
      {
        int readerId = onboardIo.Readers[1].Reader_ID;
        foreach (Door door in _controller.SCPDoors)
        {
          if (door.ReaderId == readerId || door.AlternateReaderId == readerId)
          {
            acr = door;
            break;
          }
        }

        if (acr == null)
        {
          foreach (Elevator elevator in _controller.SCPElevators)
          {
            if (elevator.ReaderId == readerId || elevator.AlternateReaderId == readerId)
            {
              acr = elevator;
              break;
            }
          }
        }
      }

      return acr;
    }

    /// <summary>
    /// When enabled, finds the first 16-reader on-board board and frees the door or elevator wired
    /// to its reader, then saves it with Update. When disabled, deletes every board except the PoE
    /// switch, ERIO 8U and 16-reader on-board types.
    /// </summary>
    private void HandleDownstreamCommunicationEnabledChange(bool isDownstreamEnabled)
    {
      if (isDownstreamEnabled)
      {
        SIO onboardIo = null;
        foreach (SIO curSio in _controller.SCPSios)
        {
          if (curSio.SIOType_ID == (int)SIOType.SIO_ON_BOARD_16_READER)
          {
            onboardIo = curSio;
            break;
          }
        }

        ACR acr = FindAcrUsingReaderPort(onboardIo);
        if (acr != null)
        {
          // The match may have been on either reader id, so the primary id is checked to decide
          // which one to set to -1. If onboardIo were null, no ACR would have been found.
          if (onboardIo != null && acr.ReaderId == onboardIo.Readers[1].Reader_ID)
          {
            acr.ReaderId = -1;
          }
          else
          {
            acr.AlternateReaderId = -1;
          }
          acr.Update();
        }
      }
      else
      {
        List<SIO> sios = new List<SIO>();
        foreach (SIO currentSio in _controller.SCPSios)
        {
          switch ((SIOType)currentSio.SIOType_ID)
          {
            case SIOType.SIO_POE_SWITCH5:
            case SIOType.SIO_POE_ERIO_8U:
            case SIOType.SIO_ON_BOARD_16_READER:
              break;
            default:
              sios.Add(currentSio);
              break;
          }
        }

        sios.ForEach(delegate(SIO sioToDelete)
        {
          _controller.SCPSios.Remove(sioToDelete);
          sioToDelete.Delete();
        });
      }
    }
    /// <summary>
    /// The range entry controls and grid appear only for DHCP. The instruction text is set for the
    /// three listed modes, and any other mode leaves the label unchanged.
    /// </summary>
    private void SetDhcpUiVisible(AddressingMode addressingMode)
    {
      bool isDhcp = (addressingMode == AddressingMode.Dhcp);
      
      _maskedTextBoxStartAddress.Visible = isDhcp;
      _maskedTextBoxEndAddress.Visible = isDhcp;
      _labelStartAddress.Visible = isDhcp;
      _labelEndAddress.Visible = isDhcp;
      _buttonAddRange.Visible = isDhcp;
      _dataGridViewIpRanges.Visible = isDhcp;
      switch (addressingMode)
      {
        case AddressingMode.Dhcp:
          _labelDhcpInstructions.Text =
            ResUI.Please_specify_the_IP_address_ranges_which_represent_the_pool_of_available_addresses_assignable_to_PoE_One_Door_Reader_Boards___PoE_One_Door_Reader_Boards_associated_with_this_controller_are_assigned_an_IP_address_from_these_ranges_;
          break;
        case AddressingMode.AutoIp:
          _labelDhcpInstructions.Text =
            ResUI.The_DIP_switches_on_each_of_the_PoE_One_Door_Reader_Boards_must_be_set_for_DHCP__Set_1_ON__2_OFF__3_OFF__and_4_OFF__then_press_RESET_S2___The_network_must_have_a_DNS_server_that_resolves_the_names_of_the_PoE_One_Door_Reader_Boards;
          break;
        case AddressingMode.Static:
          _labelDhcpInstructions.Text =
            ResUI.The_IP_address_must_be_set_on_each_PoE_One_Door_Reader_Board_using_a_separate_utility__included_on_the_PremiSys_installation_disk__See_the_addressing_tool_s_documentation_for_more_information;
          break;
      }
    }
    /// <summary>
    /// When showing, Permissions is removed and re-added after MSP and Card Database so it stays
    /// the last tab. The Contains check keeps repeated calls from adding duplicates. Hiding also
    /// removes the DHCP, Summary and Memory tabs, which showing does not restore.
    /// </summary>
    private void SetUiVisibilityForRalvaria(bool isVisible)
      {
      if (isVisible && !_TabControlProperties.TabPages.Contains(_tabPageCardDatabase))
      {
        _TabControlProperties.TabPages.Remove(_tabPagePermissions);
        _TabControlProperties.TabPages.Add(_tabPageMsp);
        _TabControlProperties.TabPages.Add(_tabPageCardDatabase);
        _TabControlProperties.TabPages.Add(_tabPagePermissions);
      }
      else if (!isVisible)
      {
        _TabControlProperties.TabPages.Remove(_tabPageMsp);
        _TabControlProperties.TabPages.Remove(_tabPageCardDatabase);
        _TabControlProperties.TabPages.Remove(_tabPageDhcp);
        _TabControlProperties.TabPages.Remove(_tabPageSummary);
        _TabControlProperties.TabPages.Remove(_tabPageMemory);
      }

      _textBoxTransactionsToKeep.Visible = isVisible;
      _labelPhysicalAddress.Visible = isVisible;
      _textBoxPhysicalAddress.Visible = isVisible;
      _labelRetryCount.Visible = isVisible;
      _textBoxRetryCount.Visible = isVisible;
      _labelCommString.Visible = isVisible;
      _maskedTextBoxIpAddress.Visible = isVisible;
      _textBoxPort.Visible = isVisible;
      _buttonDiscover.Visible = isVisible;
      _labelOfflineTime.Visible = isVisible;
      _textBoxPollDelay.Visible = isVisible;
      _textBoxOfflineTime.Visible = isVisible;
      _labelPortDelay.Visible = isVisible;
      _labelTransactionsToKeep.Visible = isVisible;

      // The alternate port group is hidden in both states.
      _groupBoxAltPort.Visible = false;

      // A PoE one-door controller hides only the free-text comm string and leaves the IP, port and
      // discover controls as set above. Non-Ethernet channels show the raw comm string instead of
      // IP and port. Ethernet channels show IP and port and relabel the field.
      var scpType = (DataRowView)_comboBoxScpType.SelectedItem;
      if (scpType != null && Convert.ToInt16(scpType[Common.SQL.Col.SCPType_ID]) == (short)ScpType.POE_ONE_DOOR_CONTROLLER)
      {
        _textBoxCommString.Visible = false;
      }
      else if (_channelCommType != CommType.Ethernet && _channelCommType != CommType.EthernetProcTCP)
      {
        _textBoxCommString.Text = _controller.CommString;
        _textBoxCommString.Visible = true;
        _maskedTextBoxIpAddress.Visible = false;
        _textBoxPort.Visible = false;
        _buttonDiscover.Visible = false;
      }
      else
      {
        _textBoxCommString.Visible = false;
        _labelCommString.Text = ResUI._IP___Port_;
        _maskedTextBoxIpAddress.Visible = true;
        _textBoxPort.Visible = true;
        _buttonDiscover.Visible = true;
      }
    }

    /// <summary>
    /// Adds or removes the MSP tab only when needed, so repeated calls are harmless. The
    /// rack-generation controls are hidden while the tab is shown, and index 1 is selected in both
    /// branches.
    /// </summary>
    private void SetUiVisibilityForRackArmor(bool isVisible)
    {
      if (isVisible)
      {
        if (!_TabControlProperties.TabPages.Contains(_tabPageMsp))
        {
          _TabControlProperties.TabPages.Add(_tabPageMsp);
        }
        _labelGenerateRacks.Visible = false;
        _comboBoxGenerateRackType.Visible = false;
        _comboBoxGenerateRackType.SelectedIndex = 1;
      }
      else
      {
        if (_TabControlProperties.TabPages.Contains(_tabPageMsp))
        {
          _TabControlProperties.TabPages.Remove(_tabPageMsp);
        }
        _labelGenerateRacks.Visible = true;
        _comboBoxGenerateRackType.Visible = true;
        _comboBoxGenerateRackType.SelectedIndex = 1;
      }
    }

    /// <summary>
    /// For R13, both 115200 and 2400 are dropped from the list. Other types drop only 115200.
    /// </summary>
    private void LoadComboBoxMspBaudRate(ScpType controllerType)
    {
      _comboBoxMspBaudRate.DisplayMember = "Name";
      _comboBoxMspBaudRate.ValueMember = "ID";
      if (controllerType == ScpType.R13)
      {
        _comboBoxMspBaudRate.DataSource = LookupTable.BaudRate.Where(b => b.ID != 115200 && b.ID != 2400).ToList();
        // 2400 is not in the R13 list, so a stored 2400 is not assigned as the selection.
        if (_controller.MSPBaudRate != 2400)
        {
          _comboBoxMspBaudRate.SelectedValue = _controller.MSPBaudRate;
        }
      }
      else 
      {
        _comboBoxMspBaudRate.DataSource = LookupTable.BaudRate.Where(b => b.ID != 115200).ToList();
        _comboBoxMspBaudRate.SelectedValue = _controller.MSPBaudRate;
      }

      // A Pegasus board anywhere on the controller overrides both lists above with the single
      // value 38400.
      if (_controller.SCPSios.Cast<SIO>().Any(sio => sio.SIOType_ID == (int)SIOType.SIO_INTERLOGIX_PEGASUS))
      {
        //For a control panel, the baudrate must match the SIO, which must match exactly what the hardware is set to.
        _comboBoxMspBaudRate.DataSource = LookupTable.BaudRate.Where(b =>b.ID == 38400).ToList();
        _comboBoxMspBaudRate.SelectedValue = 38400;
      }
    }
  }
}
