/*
 * Shows, for the record whose ID is set through ScpId, a two-column grid of per-object-type
 * figures that a button toggles between stored-object counts and estimated memory use. On Load it
 * builds one caption label and one value label per index constant. When an ID was set, it then
 * fills _ActualCount from the ID_SCPSummary procedure and _AllocatedCount from ID_Command_1107.
 * Finally it calls the toggle handler once, which shows the counts. The memory view multiplies
 * each allocated count by a per-type byte size and stores the sum in the extra last array slot,
 * which ConfMemory exposes. ScpId must be set before the control loads, because Load is the only
 * place the data is read.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Data;
using System.Data.SqlClient;
using TelmeVan;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI.Controls
{

    /// <summary>
    /// Every array here is sized ConfMemTotal + 1. Index constants 0 through 22 each address one
    /// object type, and index 23 holds the memory total plus a label pair that is never shown.
    /// </summary>
    public class SCPSummary : UserControl
    {
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Caption and value for the total memory figure; they are visible only while the memory
        /// view is shown.
        /// </summary>
        private System.Windows.Forms.Label labelConfMem;
        private System.Windows.Forms.Label labelconfmemvalue;
        /// <summary>
        /// Switches between the count view and the memory view through buttonMode_Click.
        /// </summary>
        private System.Windows.Forms.Button buttonMode;

        /// <summary>
        /// Filled in Load, one element per index: CntName holds the captions, CntVal holds a number
        /// followed by a unit suffix.
        /// </summary>
        private Label[] CntName = new Label[ConfMemTotal + 1];
        private Label[] CntVal = new Label[ConfMemTotal + 1];
        /// <summary>
        /// Fixed captions used in design mode; at run time CreateLabelArray replaces them with
        /// resource strings. Their order must match the index constants below, and the trailing
        /// empty string captions the hidden slot 23.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private string[] CntLabels = new string[] {
        "Design MSP Port",
        "Design I/O",
        "Design Input",
        "Design Output",
        "Design Reader",
        "Design Monitor Point",
        "Design Control Point",
        "Design Door / Elevator",
        "Design Access Level",
        "Design Access Level Time Zone",
        "Design Trigger",
        "Design Procedure",
        "Design Time Zone",
        "Design Holiday",
        "Design Monitor Group",
        "Design Control Group",
        "Design Access Area",
        "Design Actions",
        "Design Card Database",
        "Design Card Format",
        "Design Elevator Access Level",
        "Design Elev Acc Lvl Time Zone",
        "Design Card Record",
        string.Empty};

        /// <summary>
        /// -1 means no ID was assigned, and Load then skips both database reads.
        /// </summary>
        int m_SCP_ID = -1;

        /// <summary>
        /// _AllocatedCount comes from ID_Command_1107 and feeds the memory estimate, while
        /// _ActualCount comes from ID_SCPSummary and feeds the count view. _ActualMem holds bytes
        /// per type and, at index ConfMemTotal, their sum.
        /// </summary>
        int[] _AllocatedCount = new int[ConfMemTotal + 1];
        int[] _ActualCount = new int[ConfMemTotal + 1];
        int[] _ActualMem = new int[ConfMemTotal + 1];
        /// <summary>
        /// True while the memory view is current or before anything has been shown; the first
        /// toggle from Load flips it to false and shows counts.
        /// </summary>
        bool bActual = true; //either actual count or actual size

        /// <summary>
        /// Row indices into all the arrays above. Several are also used as plain numbers elsewhere:
        /// CardDatabase (18) as the row pitch in Load, and ElevatorAccLvl (20), Trigger (10) and
        /// CardRecord (22) as byte multipliers in DisplayAllocation.
        /// </summary>
        private const int MSPPort = 0;
        private const int Sio = 1;
        private const int Input = 2;
        private const int Output = 3;
        private const int Reader = 4;
        private const int MonitorPoint = 5;
        private const int ControlPoint = 6;
        private const int Acr = 7;
        private const int AccessLevel = 8;
        private const int AccLvlTimezone = 9;
        private const int Trigger = 10;
        private const int Procedure = 11;
        private const int Timezone = 12;
        private const int Holiday = 13;
        private const int MonitorGroup = 14;
        private const int ControlGroup = 15;
        private const int AccessArea = 16;
        private const int Action = 17;
        private const int CardDatabase = 18;
        private const int CardFormat = 19;
        private const int ElevatorAccLvl = 20;
        private const int ElevAccLvlTimezone = 21;
        private const int CardRecord = 22;
        /// <summary>
        /// One past the last type index; it sizes the arrays and marks the slot that holds the
        /// total.
        /// </summary>
        private const int ConfMemTotal = 23;

        /// <summary>
        /// Write-only, and must be set before Load runs, because both reads happen only there.
        /// </summary>
        public int ScpId { set { m_SCP_ID = value; } }

        /// <summary>
        /// Sum computed by DisplayAllocation; it reads 0 until the memory view has been shown at
        /// least once after Load.
        /// </summary>
        public int ConfMemory { get { return _ActualMem[ConfMemTotal]; } }

        public SCPSummary()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Rebuilds the captions from localized resources in the same index order, keeping the
        /// empty entry for slot 23. Load calls it only outside design mode.
        /// </summary>
        private void CreateLabelArray()
        {
            CntLabels = new string[] {
        ResConstants.ScpSummaryLabelMspPort,
        ResConstants.ScpSummaryLabelIo,
        ResConstants.ScpSummaryLabelInput,
        ResConstants.ScpSummaryLabelOutput,
        ResConstants.ScpSummaryLabelReader,
        ResConstants.ScpSummaryLabelMonitorPoint,
        ResConstants.ScpSummaryLabelControlPoint,
        ResConstants.ScpSummaryLabelDoorElev,
        ResConstants.ScpSummaryLabelAccessLevel,
        ResConstants.ScpSummaryLabelAccessLevelTimeZone,
        ResConstants.ScpSummaryLabelTrigger,
        ResConstants.ScpSummaryLabelProcedure,
        ResConstants.ScpSummaryLabelTimeZone,
        ResConstants.ScpSummaryLabelHoliday,
        ResConstants.ScpSummaryLabelMonitorGroup,
        ResConstants.ScpSummaryLabelControlGroup,
        ResConstants.ScpSummaryLabelAccessArea,
        ResConstants.ScpSummaryLabelAction,
        ResConstants.ScpSummaryLabelCardDatabase,
        ResConstants.ScpSummaryLabelCardFormat,
        ResConstants.ScpSummaryLabelElevatorAccessLevel,
        ResConstants.ScpSummaryLabelElevatorAccessLevelTimeZone,
        ResConstants.ScpSummaryLabelCardRecord,
        string.Empty};
        }

        /// <summary>
        /// Writes each type's stored-object count followed by the ScpSummaryDefined suffix; for
        /// example, 3 readers show as "3" plus that suffix. Slot 23 is not touched, and the caller
        /// hides it along with the total labels.
        /// </summary>
        private void DisplayCounts()
        {
            string defined = ResConstants.ScpSummaryDefined;
            CntVal[MSPPort].Text = _ActualCount[MSPPort].ToString() + defined;
            CntVal[Sio].Text = _ActualCount[Sio].ToString() + defined;
            CntVal[Input].Text = _ActualCount[Input].ToString() + defined;
            CntVal[Output].Text = _ActualCount[Output].ToString() + defined;
            CntVal[Reader].Text = _ActualCount[Reader].ToString() + defined;
            CntVal[MonitorPoint].Text = _ActualCount[MonitorPoint].ToString() + defined;
            CntVal[ControlPoint].Text = _ActualCount[ControlPoint].ToString() + defined;
            CntVal[Acr].Text = _ActualCount[Acr].ToString() + defined;
            CntVal[AccessLevel].Text = _ActualCount[AccessLevel].ToString() + defined;
            CntVal[AccLvlTimezone].Text = _ActualCount[AccLvlTimezone].ToString() + defined;
            CntVal[Trigger].Text = _ActualCount[Trigger].ToString() + defined;
            CntVal[Procedure].Text = _ActualCount[Procedure].ToString() + defined;
            CntVal[Timezone].Text = _ActualCount[Timezone].ToString() + defined;
            CntVal[Holiday].Text = _ActualCount[Holiday].ToString() + defined;
            CntVal[MonitorGroup].Text = _ActualCount[MonitorGroup].ToString() + defined;
            CntVal[ControlGroup].Text = _ActualCount[ControlGroup].ToString() + defined;
            CntVal[AccessArea].Text = _ActualCount[AccessArea].ToString() + defined;
            CntVal[Action].Text = _ActualCount[Action].ToString() + defined;
            CntVal[CardDatabase].Text = _ActualCount[CardDatabase].ToString() + defined;
            CntVal[CardFormat].Text = _ActualCount[CardFormat].ToString() + defined;
            CntVal[ElevatorAccLvl].Text = _ActualCount[ElevatorAccLvl].ToString() + defined;
            CntVal[ElevAccLvlTimezone].Text = _ActualCount[ElevAccLvlTimezone].ToString() + defined;
            CntVal[CardRecord].Text = _ActualCount[CardRecord].ToString() + defined;
        }

        /// <summary>
        /// Converts each allocated count to bytes with a fixed per-type size and shows the result;
        /// types assigned 0 add nothing to the total. For example, 2 allocated MSP ports give 2 *
        /// 670 = 1340 bytes.
        /// </summary>
        private void DisplayAllocation()
        {
            string bytes = ResConstants.ScpSummaryBytes; //Actual memory consumption

            _ActualMem[MSPPort] = _AllocatedCount[MSPPort] * 670; //constant 
            CntVal[MSPPort].Text = _ActualMem[MSPPort].ToString() + bytes;

            _ActualMem[Sio] = _AllocatedCount[Sio] * 126; //constant
            CntVal[Sio].Text = _ActualMem[Sio].ToString() + bytes;

            // ElevatorAccLvl is 20, so 5 allocated inputs give 100 bytes; the monitor point and
            // action rows use the same multiplier.
            _ActualMem[Input] = _AllocatedCount[Input] * ElevatorAccLvl;
            CntVal[Input].Text = _ActualMem[Input].ToString() + bytes;

            _ActualMem[Output] = _AllocatedCount[Output] * 24; //constant
            CntVal[Output].Text = _ActualMem[Output].ToString() + bytes;

            _ActualMem[Reader] = _AllocatedCount[Reader] * 80; //constant
            CntVal[Reader].Text = _ActualMem[Reader].ToString() + bytes;

            _ActualMem[MonitorPoint] = _AllocatedCount[MonitorPoint] * ElevatorAccLvl;
            CntVal[MonitorPoint].Text = _ActualMem[MonitorPoint].ToString() + bytes;

            _ActualMem[ControlPoint] = _AllocatedCount[ControlPoint] * 32;
            CntVal[ControlPoint].Text = _ActualMem[ControlPoint].ToString() + bytes;

            _ActualMem[Acr] = _AllocatedCount[Acr] * 506;
            CntVal[Acr].Text = _ActualMem[Acr].ToString() + bytes;

            // Trigger is 10, so 4 allocated access levels give 40 bytes.
            _ActualMem[AccessLevel] = _AllocatedCount[AccessLevel] * Trigger;
            CntVal[AccessLevel].Text = _ActualMem[AccessLevel].ToString() + bytes;

            _ActualMem[AccLvlTimezone] = 0; // no actual value
            CntVal[AccLvlTimezone].Text = _ActualMem[AccLvlTimezone].ToString() + bytes;

            // CardRecord is 22, so 3 allocated triggers give 66 bytes.
            _ActualMem[Trigger] = _AllocatedCount[Trigger] * CardRecord; //constant
            CntVal[Trigger].Text = _ActualMem[Trigger].ToString() + bytes;

            _ActualMem[Procedure] = _AllocatedCount[Procedure] * 4; //constant
            CntVal[Procedure].Text = _ActualMem[Procedure].ToString() + bytes;

            _ActualMem[Timezone] = _AllocatedCount[Timezone] * 40; //constant
            CntVal[Timezone].Text = _ActualMem[Timezone].ToString() + bytes;

            _ActualMem[Holiday] = _AllocatedCount[Holiday] * 4; //constant
            CntVal[Holiday].Text = _ActualMem[Holiday].ToString() + bytes;

            _ActualMem[MonitorGroup] = _AllocatedCount[MonitorGroup] * 260; //constant
            CntVal[MonitorGroup].Text = _ActualMem[MonitorGroup].ToString() + bytes;

            _ActualMem[ControlGroup] = 0; // no value
            CntVal[ControlGroup].Text = _ActualMem[ControlGroup].ToString() + bytes;

            _ActualMem[AccessArea] = _AllocatedCount[AccessArea] * 38; //constant
            CntVal[AccessArea].Text = _ActualMem[AccessArea].ToString() + bytes;

            _ActualMem[Action] = _AllocatedCount[Action] * ElevatorAccLvl;
            CntVal[Action].Text = _ActualMem[Action].ToString() + bytes;

            _ActualMem[CardDatabase] = 0; // no value
            CntVal[CardDatabase].Text = _ActualMem[CardDatabase].ToString() + bytes;

            _ActualMem[CardFormat] = 0; // no value
            CntVal[CardFormat].Text = _ActualMem[CardFormat].ToString() + bytes;

            _ActualMem[ElevatorAccLvl] = _AllocatedCount[ElevatorAccLvl] * 128; //constant
            CntVal[ElevatorAccLvl].Text = _ActualMem[ElevatorAccLvl].ToString() + bytes;

            _ActualMem[ElevAccLvlTimezone] = 0; // no value
            CntVal[ElevAccLvlTimezone].Text = _ActualMem[ElevAccLvlTimezone].ToString() + bytes;

            _ActualMem[CardRecord] = 0; // no value
            CntVal[CardRecord].Text = _ActualMem[CardRecord].ToString() + bytes;

            // The total is reset before summing so that a repeated toggle does not add onto the
            // previous total. The loop covers indices 0 to 22 only, so the total never counts
            // itself.
            _ActualMem[ConfMemTotal] = 0;
            for (int i = 0; i < ConfMemTotal; i++)
            {
                _ActualMem[ConfMemTotal] = _ActualMem[ConfMemTotal] + _ActualMem[i];
            }
            // The grand total goes to labelconfmemvalue, not to the hidden slot 23 labels.
            labelconfmemvalue.Text = _ActualMem[ConfMemTotal].ToString() + bytes;
        }

        /// <summary>
        /// Fills _ActualCount for m_SCP_ID. Each row overwrites all 23 counts, so with several rows
        /// the last one wins; with no rows the zeros set in Load remain.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void ReadSCPCounts()
        {
            try
            {
                // The using blocks close the reader and the connection even when a read throws.
                using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_SCPSummary");
                    cmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter paramSCP_ID =
                        new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(paramSCP_ID, m_SCP_ID);
                    cmd.Parameters.Add(paramSCP_ID);
                    cmd.Connection = conn;
                    conn.Open();
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.HasRows)
                        {
                            while (dr.Read())
                            {
                                // Each column is read through GetShort and widened to int; the
                                // column names match those read in ReadSCPMemoryUsage, index for
                                // index.
                                _ActualCount[MSPPort] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["MSP_PORTS"]);
                                _ActualCount[Sio] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_SIOS"]);
                                _ActualCount[Input] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_INPUTS"]);
                                _ActualCount[Output] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_OUTPUTS"]);
                                _ActualCount[Reader] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_READERS"]);
                                _ActualCount[MonitorPoint] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_MONITORPOINTS"]);
                                _ActualCount[ControlPoint] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CONTROLPOINTS"]);
                                _ActualCount[Acr] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACRS"]);
                                _ActualCount[AccessLevel] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACCESSLEVELS"]);
                                _ActualCount[AccLvlTimezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_ACCESSLEVELTIMEZONES"]);
                                _ActualCount[Trigger] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_TRIGGERS"]);
                                _ActualCount[Procedure] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_PROCEDURES"]);
                                _ActualCount[Timezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_TIMEZONES"]);
                                _ActualCount[Holiday] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_HOLIDAYS"]);
                                _ActualCount[MonitorGroup] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_MONITORGROUPS"]);
                                _ActualCount[ControlGroup] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CONTROLPOINTGROUPS"]);
                                _ActualCount[AccessArea] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACCESSAREA"]);
                                _ActualCount[Action] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACTION"]);
                                _ActualCount[CardDatabase] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDDATABASE"]);
                                _ActualCount[CardFormat] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDFORMAT"]);
                                _ActualCount[ElevatorAccLvl] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ELEVACCESSLEVEL"]);
                                _ActualCount[ElevAccLvlTimezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_ELEVACCESSLEVELTIMEZONES"]);
                                _ActualCount[CardRecord] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDS"]);
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Every failure is traced, and it is rethrown only when the handler returns true.
                // Otherwise it is swallowed, and any counts assigned before the failure keep their
                // new values.
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
        }

        /// <summary>
        /// Follows the same steps as ReadSCPCounts but calls ID_Command_1107 and fills
        /// _AllocatedCount, which is the only input to DisplayAllocation.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void ReadSCPMemoryUsage()
        {
            try
            {
                using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_Command_1107");
                    cmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter paramSCP_ID =
                        new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(paramSCP_ID, m_SCP_ID);
                    cmd.Parameters.Add(paramSCP_ID);
                    cmd.Connection = conn;
                    conn.Open();
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.HasRows)
                        {
                            while (dr.Read())
                            {
                                _AllocatedCount[MSPPort] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["MSP_PORTS"]);
                                _AllocatedCount[Sio] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_SIOS"]);
                                _AllocatedCount[Input] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_INPUTS"]);
                                _AllocatedCount[Output] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_OUTPUTS"]);
                                _AllocatedCount[Reader] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_READERS"]);
                                _AllocatedCount[MonitorPoint] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_MONITORPOINTS"]);
                                _AllocatedCount[ControlPoint] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CONTROLPOINTS"]);
                                _AllocatedCount[Acr] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACRS"]);
                                _AllocatedCount[AccessLevel] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACCESSLEVELS"]);
                                _AllocatedCount[AccLvlTimezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_ACCESSLEVELTIMEZONES"]);
                                _AllocatedCount[Trigger] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_TRIGGERS"]);
                                _AllocatedCount[Procedure] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_PROCEDURES"]);
                                _AllocatedCount[Timezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_TIMEZONES"]);
                                _AllocatedCount[Holiday] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_HOLIDAYS"]);
                                _AllocatedCount[MonitorGroup] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_MONITORGROUPS"]);
                                _AllocatedCount[ControlGroup] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CONTROLPOINTGROUPS"]);
                                _AllocatedCount[AccessArea] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACCESSAREA"]);
                                _AllocatedCount[Action] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ACTION"]);
                                _AllocatedCount[CardDatabase] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDDATABASE"]);
                                _AllocatedCount[CardFormat] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDFORMAT"]);
                                _AllocatedCount[ElevatorAccLvl] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_ELEVACCESSLEVEL"]);
                                _AllocatedCount[ElevAccLvlTimezone] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_ELEVACCESSLEVELTIMEZONES"]);
                                _AllocatedCount[CardRecord] = TelmeVan.Data.SqlClient.SqlParamHelper.GetShort(dr["NUM_OF_CARDS"]);
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                // When the error is swallowed, the allocated counts stay at zero or are only
                // partly filled, which lowers the memory total computed later.
                if (AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
        }

        /// <summary>
        /// Builds the label grid, resets all arrays, reads both data sets when an ID is set, and
        /// shows the count view. In design mode it keeps the fixed captions, shows placeholder text
        /// and skips the database.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void SCPSummary_Load(object sender, EventArgs e)
        {
            if (!DesignMode)
                CreateLabelArray();

            int LocX = 0;
            int LocY = 0;

            // The loop also runs for index 23, so the hidden total slot gets a label pair too.
            for (int i = MSPPort; i < ConfMemTotal + 1; i++)
            {
                CntName[i] = new Label();
                CntVal[i] = new Label();

                _AllocatedCount[i] = 0;

                _ActualCount[i] = 0;

                _ActualMem[i] = 0;

                // Indices 0 to 11 go in the left column at x = 8, and 12 to 23 in the right column
                // at x = 252, with CardDatabase (18) as the row pitch. For example, Holiday (13)
                // gets LocY = (13 - 12) * 18 = 18, so its caption sits at (252, 23) and its value
                // at (375, 23).
                if (i < Timezone)
                {
                    LocY = i * CardDatabase;
                    LocX = 8;
                }
                else
                {
                    LocY = (i - Timezone) * CardDatabase;
                    LocX = 8 + 244;
                }

                CntName[i].Location = new Point(LocX, LocY + 5);
                CntName[i].Size = new Size(140, 16);

                // Each value label starts 123 pixels to the right of its caption's left edge and
                // is right-aligned within its 100-pixel width.
                CntVal[i].Location = new Point(LocX + 115 + 8, LocY + 5);
                CntVal[i].Size = new Size(100, 16);

                CntName[i].TextAlign = ContentAlignment.MiddleLeft;
                CntVal[i].TextAlign = ContentAlignment.MiddleRight;

                CntName[i].Text = CntLabels[i];
                // At run time the not-applicable text shows until the first toggle replaces it;
                // the designer shows a fixed placeholder instead.
                if (!DesignMode)
                    CntVal[i].Text = ResConstants.ScpSummaryNotApplicable;
                else
                    CntVal[i].Text = "(count)";

                _ActualCount[i] = 0;

                _AllocatedCount[i] = 0;

                _ActualMem[i] = 0;

                // The labels are added directly to this control, after the designer-created button
                // and total labels.
                this.Controls.Add(CntName[i]);
                this.Controls.Add(CntVal[i]);

            }
            if (!DesignMode)
            {
                // Both reads run only when an ID was assigned; without one, every array stays 0.
                if (m_SCP_ID != -1)
                {
                    ReadSCPCounts();
                    ReadSCPMemoryUsage();
                }
                // Called while bActual is still true, so this first toggle switches to the count
                // view. It replaces the placeholder text even when no ID was set, in which case
                // every count reads 0.
                buttonMode_Click(null, new EventArgs());
            }
        }

        /// <summary>
        /// Flips between the views. From the memory or initial state it hides the total labels,
        /// sets the button text to ScpSummaryModeMemory and shows counts. Otherwise it shows the
        /// total labels, sets ScpSummaryModeCount and recomputes memory. Slot 23 stays hidden in
        /// both branches.
        /// </summary>
        private void buttonMode_Click(object sender, EventArgs e)
        {
            if (bActual)
            {
                bActual = false;
                labelConfMem.Visible = false;
                labelconfmemvalue.Visible = false;
                CntName[ConfMemTotal].Visible = false;
                CntVal[ConfMemTotal].Visible = false;

                buttonMode.Text = ResConstants.ScpSummaryModeMemory;

                DisplayCounts();

            }
            else
            {
                bActual = true;
                labelConfMem.Visible = true;
                labelconfmemvalue.Visible = true;
                CntName[ConfMemTotal].Visible = false;
                CntVal[ConfMemTotal].Visible = false;

                buttonMode.Text = ResConstants.ScpSummaryModeCount;

                // Memory is recomputed from _AllocatedCount on every switch to this view, which
                // also refreshes the value ConfMemory returns.
                DisplayAllocation();
            }

        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on explicit disposal. The labels built in Load
            // sit in Controls and are released by the base Control.Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Creates the total caption, its value label and the mode button, applies their layout and
        /// text from the resource file, and wires the Click and Load handlers. The per-type labels
        /// are created in Load, not here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SCPSummary));
            this.labelConfMem = new System.Windows.Forms.Label();
            this.labelconfmemvalue = new System.Windows.Forms.Label();
            this.buttonMode = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // labelConfMem
            // 
            resources.ApplyResources(this.labelConfMem, "labelConfMem");
            this.labelConfMem.Name = "labelConfMem";
            // 
            // labelconfmemvalue
            // 
            this.labelconfmemvalue.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.labelconfmemvalue, "labelconfmemvalue");
            this.labelconfmemvalue.Name = "labelconfmemvalue";
            // 
            // buttonMode
            // 
            resources.ApplyResources(this.buttonMode, "buttonMode");
            this.buttonMode.Name = "buttonMode";
            this.buttonMode.UseVisualStyleBackColor = true;
            this.buttonMode.Click += new System.EventHandler(this.buttonMode_Click);
            // 
            // SCPSummary
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.buttonMode);
            this.Controls.Add(this.labelConfMem);
            this.Controls.Add(this.labelconfmemvalue);
            this.Name = "SCPSummary";
            this.Load += new System.EventHandler(this.SCPSummary_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
