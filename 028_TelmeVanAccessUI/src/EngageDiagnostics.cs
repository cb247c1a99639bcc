/*
 * Gathers diagnostics for one Engage lock from the system database and exposes them as bindable
 * tables and formatted JSON text, then packs everything into a password-protected zip archive.
 * Load records the time, fills the summary, transactions and audits tables, and then reads the
 * three stored JSON documents. Every property setter raises PropertyChanged so a bound view
 * refreshes. Save must follow a Load, because it dereferences the tables with the null-forgiving
 * operator and names each entry from the load timestamp.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;
using TelmeVan.Sydero;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using Ionic.Zip;
using Newtonsoft.Json.Linq;

namespace TelmeVan.AccessUI;

[Localizable(false)]
public class EngageDiagnostics : INotifyPropertyChanged
{
    private readonly EngageLock _engageLock;
    private DateTime _timestamp;
    public const string DefaultFileExt = "IDENG";
    private const string ZipPassword = "ZIP_PASSWORD_PLACEHOLDER";
    private string? _configJson;
    private string? _configJsonDate;

    private string? _dbJson;

    private string? _dbJsonDate;
    private string? _propertiesJson;
    private string? _propertiesJsonDate;
    private DataTable? _summaryDataTable;

    private DataTable? _transactionsDataTable;
    private DataTable? _auditsDataTable;
    /// <summary>
    /// Built from the device ID and the local time captured by the last Load, to the second. Before
    /// any Load, the timestamp is DateTime's default value.
    /// </summary>
    public string DefaultFileName => $"{_engageLock.DeviceId}-{_timestamp:yyyyMMddHHmmss}";

    public DataTable? SummaryDataTable
    {
        get => _summaryDataTable;
        private set { _summaryDataTable = value; OnPropertyChanged(); }
    }
    public DataTable? TransactionsDataTable
    {
        get => _transactionsDataTable;
        private set { _transactionsDataTable = value; OnPropertyChanged(); }
    }
    public DataTable? AuditsDataTable
    {
        get => _auditsDataTable;
        private set { _auditsDataTable = value; OnPropertyChanged(); }
    }

    public string? ConfigJson { get => _configJson; private set { _configJson = value; OnPropertyChanged(); } }
    public string? ConfigJsonDate { get => _configJsonDate; private set { _configJsonDate = value; OnPropertyChanged(); } }
    public string? DbJson { get => _dbJson; private set { _dbJson = value; OnPropertyChanged(); } }
    public string? DbJsonDate { get => _dbJsonDate; private set { _dbJsonDate = value; OnPropertyChanged(); } }
    public string? PropertiesJson { get => _propertiesJson; private set { _propertiesJson = value; OnPropertyChanged(); } }
    public string? PropertiesJsonDate
    {
        get => _propertiesJsonDate;
        private set { _propertiesJsonDate = value; OnPropertyChanged(); }
    }

    
    /// <summary>
    /// Passing false for loadImmediately defers all database access until the caller invokes Load.
    /// </summary>
    public EngageDiagnostics(EngageLock engageLock, bool loadImmediately = true)
    {
        _engageLock = engageLock;
        if (loadImmediately)
        {
            Load();
        }
    }
    public void Load()
    {
        // The timestamp is taken before loading, so DefaultFileName and the archive entries
        // reflect when this data was read.
        _timestamp = DateTime.Now;
        LoadLockData();
        LoadJson();
    }
    private void LoadLockData()
    {
        // A new table is made on each call, so repeated loads do not add the columns and rows a
        // second time.
        SummaryDataTable = new DataTable();
        using var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr!);
        // The result is null when no message row exists for this lock, and then every value read
        // from the properties JSON falls back to "?".
        var ndeMessage = dc.NdeDbMessages.FirstOrDefault(s => s.LockId == _engageLock.DeviceId);

        string? propertiesJson = ndeMessage?.PropertiesJson;
        var propertiesJObject = propertiesJson == null ? null : JObject.Parse(propertiesJson);
        // For gateway-linked locks, properties sit under edgeDevice.config. For Wi-Fi locks, the
        // same keys sit at the root of the properties JSON.
        bool isEngageGateway = _engageLock is LinkedEngageLock;

        SummaryDataTable.Columns.Add(new DataColumn("Item", typeof(string)));
        SummaryDataTable.Columns.Add(new DataColumn("Value", typeof(string)));
        SummaryDataTable.Rows.Add("Name", _engageLock.Name);
        SummaryDataTable.Rows.Add("Lock ID", _engageLock.DeviceId);

        string? lockTypeString;
        if (isEngageGateway)
        {
            // Any missing key along the null-conditional chain yields "?". The model is
            // upper-cased before it is mapped to a control string.
            string model = propertiesJObject?["edgeDevice"]?["config"]?["lockPrmtrs"]?["mdl"]?.Value<string>()?.ToUpper() ?? "?";
            lockTypeString = SyderoHelpers.EngageModelHelper.GetSchlageControlString(model);
            SummaryDataTable.Rows.Add("Lock Type", lockTypeString);
            SummaryDataTable.Rows.Add("Main FW",
                propertiesJObject?["edgeDevice"]?["config"]?["fwVer"]?["main"]?.Value<string>() ?? "?");
            // No voltage row is added when the lock type string is "CTE".
            if (lockTypeString != "CTE")
            {
                SummaryDataTable.Rows.Add("Voltage",
                    propertiesJObject?["edgeDevice"]?["config"]?["battV"]?["main"]?.Value<string>() ?? "?");

            }
        }
        else
        {
            string model = propertiesJObject?["lockPrmtrs"]?["mdl"]?.Value<string>()?.ToUpper() ?? "?";
            lockTypeString = SyderoHelpers.EngageModelHelper.GetSchlageControlString(model);
            // The reader is matched on the lock's node ID, and its UpdateFirmware flag feeds the
            // "Update FW" row.
            var accessControlReader = dc.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == _engageLock.Node_ID);
            SummaryDataTable.Rows.Add("Main FW", propertiesJObject?["fwVer"]?["main"]?.Value<string>() ?? "?");
            SummaryDataTable.Rows.Add("Lock Type", lockTypeString);
            if(lockTypeString != "CTE")
            {
                SummaryDataTable.Rows.Add("Voltage", propertiesJObject?["battV"]?["main"]?.Value<string>() ?? "?");
            }
            SummaryDataTable.Rows.Add("Sync Frequency", _engageLock.UpdateFequency.ToString());
            SummaryDataTable.Rows.Add("Update FW", accessControlReader?.UpdateFirmware.ToString() ?? "?");
            SummaryDataTable.Rows.Add("Last Sync", ndeMessage?.LastSyncTime?.ToString() ?? "?");
        }
        
        // This row reads "N/A" when there is no properties JSON, even if a message row exists.
        SummaryDataTable.Rows.Add("Properties Date", propertiesJson != null ? ndeMessage?.PropertiesJsonTime.ToString() : "N/A");
        SummaryDataTable.Rows.Add("Connection Type", isEngageGateway ? "IP Gateway" : "Wi-Fi");
        // ToList runs the query while the data context is still open, and then the entity list is
        // converted to a DataTable.
        TransactionsDataTable = dc.NdeTransactions.Where(t => t.LockId == _engageLock.DeviceId).ToList().ToDataTable();
        AuditsDataTable = dc.NdeAuditMessages.Where(a=> a.LockSerialNumber == _engageLock.DeviceId).ToList().ToDataTable();
    }
    
    public void LoadJson()
    {
        using var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr!);
        // This repeats the lookup from LoadLockData in a separate context, so LoadJson can be
        // called alone to refresh only the JSON text.
        var ndeMessage = dc.NdeDbMessages.FirstOrDefault(s => s.LockId == _engageLock.DeviceId);
        // A missing message or a missing column both end up as "N/A", via the null returned by
        // TryFormatJson.
        ConfigJson = TryFormatJson(ndeMessage?.ConfigJson) ?? "N/A";
        ConfigJsonDate = ndeMessage?.ConfigJsonTime?.ToString() ?? "N/A";
        DbJson = TryFormatJson(ndeMessage?.DbJson) ?? "N/A";
        DbJsonDate = ndeMessage?.DbJsonTime?.ToString() ?? "N/A";
        PropertiesJson = TryFormatJson(ndeMessage?.PropertiesJson) ?? "N/A";
        PropertiesJsonDate = ndeMessage?.PropertiesJsonTime?.ToString() ?? "N/A";
    }
    
    /// <summary>
    /// Re-serializes parsed JSON to get indented output. Null stays null, and text that raises a
    /// JsonReaderException is returned unchanged.
    /// </summary>
    private static string? TryFormatJson(string? input)
    {
        if (input == null) return null;
        try
        {
            var obj = JObject.Parse(input);
            return obj.ToString();
        }
        catch (Newtonsoft.Json.JsonReaderException)
        {
            return input;
        }
    }

    public void Save(string fileName)
    {
        // Each entry name starts with DefaultFileName, so every file in one archive shares the
        // device ID and load time.
        using var ep = new ZipFile();
        // WinZip AES-128 encryption applies to the entries added after these settings are made.
        // Encryption and password are set before any AddEntry call.
        ep.Encryption = EncryptionAlgorithm.WinZipAes128;
        ep.Password = ZipPassword;
        ep.AddEntry(DefaultFileName + "-Summary.CSV", SummaryDataTable!.ToCsv(true));
        ep.AddEntry(DefaultFileName + "-Transactions.CSV", TransactionsDataTable!.ToCsv(true));
        ep.AddEntry(DefaultFileName + "-Audits.CSV", AuditsDataTable!.ToCsv(true));
        ep.AddEntry(DefaultFileName + "-ConfigJson.TXT", ConfigJson);
        ep.AddEntry(DefaultFileName + "-DbJson.TXT", DbJson);
        ep.AddEntry(DefaultFileName + "-PropertiesJson.TXT", PropertiesJson);
        ep.Save(fileName);
    }


    public event PropertyChangedEventHandler? PropertyChanged;
    /// <summary>
    /// CallerMemberName supplies the calling property's name, so each setter raises the event for
    /// itself without passing a string.
    /// </summary>
    protected virtual void OnPropertyChanged([CallerMemberName] string? propertyName = null)
    {
        PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
    }
}
