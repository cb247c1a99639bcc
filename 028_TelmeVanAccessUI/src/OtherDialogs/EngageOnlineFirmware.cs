/*
 * Shows gateways and edge devices in a WPF window and starts online firmware upgrades through
 * Controller. For users outside the security-administrator role the window closes as soon as it
 * loads; for others it starts a refresh at once. Each refresh gathers data and merges it into the
 * resource collections through DataRowUpdater. It then sends update requests and, if auto-refresh
 * is checked and the window is still open, restarts a 15-second timer. The edge grid is filtered
 * to checked model codes on selected gateways.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Threading;
using static TelmeVan.AccessUI.OtherDialogs.DataModel;
using Application = System.Windows.Application;
using MessageBox = System.Windows.MessageBox;

namespace TelmeVan.AccessUI.OtherDialogs
{
  /// <summary>
  /// Concrete collection types held in the window's resources under "Gateways" and
  /// "EdgeDeviceInfos" and cast back in code.
  /// </summary>
  public class GatewayInfos : ObservableCollection<GatewayInfo> { }
  public class EdgeDeviceInfos : ObservableCollection<EdgeDeviceInfo> { }

  public partial class EngageOnlineFirmware
  {
    private readonly Controller _controller = new Controller();
    private readonly DispatcherTimer _timer;
    /// <summary>
    /// Set on close so that a refresh finishing afterwards does not restart the timer.
    /// </summary>
    private bool _closed;
    /// <summary>
    /// Several model codes map to one checkbox, so checking CbControl selects be467, be467b and
    /// be467bm together.
    /// </summary>
    private readonly Dictionary<string, CheckBox> _checkboxesDictionary;
    /// <summary>
    /// Null shows every gateway; otherwise only gateways whose NodeId is listed are shown and sent
    /// requests.
    /// </summary>
    public List<short> NodeFilter { get; set; }

    public EngageOnlineFirmware()
    {
      InitializeComponent();

      _timer = new DispatcherTimer();
      _timer.Tick += Timer_tick;
      _timer.Interval = new System.TimeSpan(0, 0, 15);

      if (!Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
      {
        Loaded += (s, e) => { Close(); };
      }
      else
      {
        RefreshData(true);
      }
      _checkboxesDictionary = new Dictionary<string, CheckBox>
      {
        {"nde", CbNde},
        {"ndeb", CbNde},
        {"le", CbLe},
        {"leb", CbLe},
        {"be467", CbControl},
        {"be467b", CbControl},
        {"be467bm", CbControl},
        {"rmru", CbRmru},
        {"cte", CbCte},
      };
    }

    private void Window_Closed(object sender, System.EventArgs e)
    {
      _closed = true;
      _timer.Stop();
    }

    private async void Button_Click(object sender, RoutedEventArgs e)
    {
      await RefreshData(true);
    }

    private async void Timer_tick(object sender, System.EventArgs e)
    {
      // The timer stops on each tick and RefreshData restarts it, so the next refresh comes 15
      // seconds after this one ends and refreshes never overlap.
      _timer.Stop();
      if (CbRefresh.IsChecked.GetValueOrDefault())
      {
        await RefreshData(false);
      }
    }

    private async Task RefreshData(bool getEdgeDevices)
    {
      var visibleGateways = await GatherAndDisplayData();
      // Gateways are always requested; edge devices are requested only on the first or a manual
      // refresh, not on timer ticks.
      await SendRequestsToUpdateAllData(true, getEdgeDevices, visibleGateways);
      if (!_closed && CbRefresh.IsChecked.GetValueOrDefault())
      {
        _timer.Start();
      }
    }

    private async Task<List<string>> GatherAndDisplayData()
    {
      var data = await _controller.GatherData();
      var gateways = (GatewayInfos) Resources["Gateways"];
      var dataGateways = data.Gateways.Where(i => NodeFilter == null || NodeFilter.Contains(i.NodeId)).ToList();
      // Null means no filter, so requests go to all gateways.
      var visibleGateways = NodeFilter == null ? null : dataGateways.Select(gw => gw.GatewayId).ToList();

      UpdateGatewayData(gateways, dataGateways);
      // Rows are changed in place and raise no change notices, so the grid must be redrawn by
      // hand.
      DataGridGateways.Items.Refresh();
      var edges = (EdgeDeviceInfos) Resources["EdgeDeviceInfos"];
      UpdateEdgeDeviceData(edges, data.EdgeDevices);
      DataGridEdges.Items.Refresh();
      return visibleGateways;
    }

    private static void UpdateEdgeDeviceData(EdgeDeviceInfos edges, List<EdgeDeviceInfo> dataEdgeDevices)
    {
      DataRowUpdater<EdgeDeviceInfo, string>.Update(
        edges,
        dataEdgeDevices,
        arg => arg.EdgeDeviceId,
        (ed, fresh) =>
        {
          ed.GatewayId = fresh.GatewayId;
          ed.AvailableFirmware = fresh.AvailableFirmware;
          ed.FwVerMain = fresh.FwVerMain;
          ed.Json = fresh.Json;
          ed.Model = fresh.Model;
          ed.Name = fresh.Name;
          ed.Now = fresh.Now;
          ed.Status = fresh.Status;
        }
      );
    }

    private static void UpdateGatewayData(GatewayInfos gateways, List<GatewayInfo> dataGateways)
    {
      // Rows are matched by NodeId and Selected is not copied, so existing gateways keep the
      // user's choice and new ones arrive selected.
      DataRowUpdater<GatewayInfo, short>.Update(
        gateways,
        dataGateways,
        arg => arg.NodeId,
        (gw, fresh) =>
        {
          gw.AvailableFirmware = fresh.AvailableFirmware;
          gw.FirmwareVersion = fresh.FirmwareVersion;
          gw.Json = fresh.Json;
          gw.Name = fresh.Name;
          gw.NodeId = fresh.NodeId;
          gw.Now = fresh.Now;
          gw.Status = fresh.Status;
        }
      );
    }

    private async Task SendRequestsToUpdateAllData(
      bool getGateways, bool getEdgeDevices, List<string> visibleGateways)
    {
      await Controller.SendRequestsToUpdateAllData(
        getGateways, getEdgeDevices, visibleGateways, s => Status.Content = s);
    }

    private void Button_Click_TS(object sender, RoutedEventArgs e)
    {
      // The panel toggles only while left Shift is held; a plain click does nothing.
      if (System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.LeftShift))
      {
        tsPanel.Visibility =
          tsPanel.Visibility == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
      }
    }

    private async void Button_Click_Upgrade_Gateways(object sender, RoutedEventArgs e)
    {
      var gwi = (GatewayInfos) Resources["Gateways"];
      // Gateways are upgraded under the model code "gwe", and only this path passes the gateway
      // collection.
      await UpgradeOnlineDevices("gwe", "Gateway", gwi);
      DataGridGateways.Items.Refresh();
    }

    private async void Button_Click_Upgrade_Edge_Devices(object sender, RoutedEventArgs e)
    {
      var edgeTypes = SelectedModels();
      // Codes are joined with commas, e.g. "nde,ndeb" when CbNde is checked; the readable list
      // uses Distinct, so CbNde's label appears once.
      var edgeTypesString = string.Join(",", edgeTypes);
      var humanEdgeTypesString =
        string.Join(", ", _checkboxesDictionary.Where(c => c.Value.IsChecked.GetValueOrDefault())
          .Select(c => c.Value.Content.ToString()).Distinct());

      await UpgradeOnlineDevices(edgeTypesString, humanEdgeTypesString);
    }

    private List<string> SelectedModels()
    {
      return _checkboxesDictionary.Where(c => c.Value.IsChecked.GetValueOrDefault()).Select(c => c.Key).ToList();
    }

    private async Task UpgradeOnlineDevices(
      string selectedModels, string humanModels, GatewayInfos gwi = null)
    {
      var gatewayIds = GetSelectedGatewayIds();

      // The count is of gateways whose Selected flag is true.
      Status.Content = string.Format("Upgrading Firmware on {0} gateways for {1}", gatewayIds.Count, humanModels);
      await Controller.UpgradeOnlineDevices(selectedModels, gatewayIds, gwi);
    }

    private List<string> GetSelectedGatewayIds()
    {
      var gateways = (GatewayInfos) Resources["Gateways"];
      return gateways.Where(gw => gw.Selected).Select(gw => gw.GatewayId).ToList();
    }

    private void Gateways_OnFilter(object sender, FilterEventArgs e)
    {
      e.Accepted = true;
    }

    private void CvsEdgeDevices_OnFilter(object sender, FilterEventArgs e)
    {
      EdgeDeviceInfo info = e.Item as EdgeDeviceInfo;
      if (info != null)
      {
        // A row is shown only if its model code is checked and its gateway is selected; models
        // absent from the map are always hidden. Both lists are rebuilt for every row filtered.
        e.Accepted = SelectedModels().Contains(info.Model) &&
                     GetSelectedGatewayIds().Contains(info.GatewayId);
      }
    }

    private void Cb_OnChecked(object sender, RoutedEventArgs e)
    {
      // Checked events can fire while the XAML is still loading, before DataGridEdges exists.
      if (DataGridEdges != null)
      {
        CollectionViewSource.GetDefaultView(DataGridEdges.ItemsSource).Refresh();
      }
    }

    private void OnGatewaySelectionChanged(object sender, System.EventArgs e)
    {
      if (DataGridEdges != null)
      {
        CollectionViewSource.GetDefaultView(DataGridEdges.ItemsSource).Refresh();
      }
    }
  }
}
