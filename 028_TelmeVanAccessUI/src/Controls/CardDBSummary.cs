/*
 * Shows, for one card database record, how many bytes each stored field takes per card, then
 * multiplies bytes per card by the card count to get the total card memory. Setting CardDBId
 * builds a CardDatabase from the id. A found record makes DetermineSizes fill the value labels and
 * store the product in CardMemory, and a missing record or -1 makes ClearSizes write placeholders.
 * The constructor creates the 20 caption/value label pairs, but only the Load handler positions
 * them, sets the caption text and adds them to the control. At run time Load also swaps the
 * "Design" captions for resource strings.
 */
using TelmeVan.AccessUI.Platform;
using TelmeVan.BusinessObject;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace TelmeVan.AccessUI.Controls
{
    /// <summary>
    /// Summary description for CardDBSummary.
    /// </summary>
    public class CardDBSummary : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// MULTIPLIER and EQUALS become the captions of slots 16 and 18 at run time, so the right
        /// column reads as bytes per card, times, max cards, equals total card memory.
        /// </summary>
        private const string MULTIPLIER = " * ";
        private const string EQUALS = " = ";

        /// <summary>
        /// -1 means no database is selected; the CardDBId setter falls back to -1 when the lookup
        /// fails.
        /// </summary>
        private int m_CardDB_ID = -1;
        private CardDatabase cdb;
        /// <summary>
        /// Set only by DetermineSizes as card count times bytes per card; ClearSizes leaves it
        /// unchanged, and it is 0 until a valid id has been set.
        /// </summary>
        private int m_CardMemory;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Parallel arrays: CntName[i] is the caption and CntVal[i] the value for the same row i in
        /// 0..19.
        /// </summary>
        private Label[] CntName = new Label[20];
        private Label[] CntVal = new Label[20];

        // control variables
        [Localizable(false)]
        private string[] CntLabels = new string[]
        {
            "Design Basic Record:",
            "Design ID Field:", 
            "Design Access Level:",
            "Design Pin Digit:",
            "Design Issue Code:",
            "Design Antipassback:",
            "Design Act. Date:",
            "Design Exp. Date:",
            "Design Vac. Date:",
            "Design Upgrade Date:",
            "Design User Level:",
            "Design Use Limit:",
            "Design Timed Passback:",
            "Design Time Zone:",
            string.Empty,
            "Design Bytes per Card:",
            "Design  * ",
            "Design Max Cards:",
            "Design  = ",
            "Design Total Card Memory:"
        };
        // end control variables

        /// <summary>
        /// Returns current CardMemoryUsage
        /// </summary>
        public int CardMemory
        {
            // Read-only; meaningful only after CardDBId has been set to an id that resolves to a
            // record.
            get { return m_CardMemory; }
        }

        /// <summary>
        /// CardDBID
        /// </summary>
        public int CardDBId
        {
            // Write-only; every assignment recalculates or clears the value labels at once, which
            // works before Load because the constructor already created the labels.
            set
            {
                m_CardDB_ID = value;
                if (m_CardDB_ID != -1)
                {
                    cdb = new CardDatabase(m_CardDB_ID);
                    // A CardDatabase whose CardDatabase_ID comes back as -1 is treated as not
                    // found, so the field is reset to -1 and the sizes are cleared.
                    if (cdb.CardDatabase_ID == -1)
                    {
                        cdb = null; // bad card db id - null it out and clear
                        m_CardDB_ID = -1;
                        ClearSizes();
                    }
                    else
                    {
                        DetermineSizes();
                    }
                }
                else
                {
                    ClearSizes();
                }
            }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <remarks>
        /// Notes to Callers:
        /// Use the CardDBID property if using this control inside a wizard.
        /// </remarks>
        public CardDBSummary()
        {
            // InitializeComponent wires the Load event, which later lays out the labels created in
            // the loop below.
            InitializeComponent();

            // make arrays of label controls
            for (int x = 0; x < 20; x++)
            {
                // Created here rather than in Load so the CardDBId setter can write Text before
                // the control is loaded.
                CntName[x] = new Label();
                CntVal[x] = new Label();
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CardDBSummary));
            this.SuspendLayout();
            // 
            // CardDBSummary
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Name = "CardDBSummary";
            this.Load += new System.EventHandler(this.CardDBSummary_Load);
            this.ResumeLayout(false);
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Called only at run time from Load, replacing the design captions; slot 14 stays empty
        /// and slots 16 and 18 get the multiply and equals symbols.
        /// </summary>
        private void CreateLabelArray()
        {
            CntLabels = new string[]
                                {
                                    ResConstants.CardDbSummaryBasicRecord,
                                    ResConstants.CardDbSummaryIdField,
                                    ResConstants.CardDbSummaryAccessLevel,
                                    ResConstants.CardDbSummaryPinDigit,
                                    ResConstants.CardDbSummaryIssueCode, 
                                    ResConstants.CardDbSummaryAntipassback,
                                    ResConstants.CardDbSummaryActivationDate,
                                    ResConstants.CardDbSummaryExpirationDate,
                                    ResConstants.CardDbSummaryVacationDate,
                                    ResConstants.CardDbSummaryUpgradeDate,
                                    ResConstants.CardDbSummaryUserLevel,
                                    ResConstants.CardDbSummaryUseLimit,
                                    ResConstants.CardDbSummaryTimedAntipassback,
                                    ResConstants.CardDbSummaryTimeZone,
                                    string.Empty,
                                    ResConstants.CardDbSummaryBytesPerCard,
                                    MULTIPLIER,
                                    ResConstants.CardDbSummaryMaxCards,
                                    EQUALS,
                                    ResConstants.CardDbSummaryTotalCardMemory
                                };
        }

        /// <summary>
        /// Determines and displays the sizes of all the various components
        /// of the card database.
        /// </summary>
        private void DetermineSizes()
        {
            // tmp holds each field's byte count in turn and cardsize their running sum; a switch
            // below that matches no case leaves tmp at the previous field's size.
            int tmp = 0;
            int cardsize = 0;
            string bytes = ResConstants.CardDbSummaryBytes;

            // card ID's take up 7 bytes
            tmp = 7;
            CntVal[0].Text = tmp.ToString() + bytes;

            cardsize = tmp;

            // id field name
            tmp = cdb.PinDigits_CardIDSize + 4;
            // The ID field size is the configured card ID size plus 4; for example, 6 gives 10
            // bytes.
            CntVal[1].Text = tmp.ToString() + bytes;

            cardsize += tmp;

            // access levels per card
            if (cdb.AccessLevelsPerCard <= 256)
            {
                // Up to 256 access levels fit in one byte; 257 or more need two, for example 300
                // gives 2.
                tmp = 1;
            }
            else
            {
                tmp = 2;
            }
            CntVal[2].Text = tmp.ToString() + bytes;

            cardsize += tmp;

            // pin digits, two per byte
            tmp = (cdb.PinDigits_NumberOfPinDigits + 1) / 2;
            // Digits are packed two per byte, rounding up: 5 digits give (5+1)/2 = 3 bytes, 4 give
            // 2 and 0 give 0.
            CntVal[3].Text = tmp.ToString() + bytes;

            cardsize += tmp;

            // issue code
            switch (cdb.StoreIssueCode)
            {
                // Issue code setting 0, 1 or 2 maps to 0, 2 or 4 bytes.
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 2;
                    break;
                case 2:
                    tmp = 4;
                    break;
            }
            CntVal[4].Text = tmp.ToString() + bytes;

            cardsize += tmp;

            // antipassback location
            tmp = cdb.StoreAntipassbackLoc;
            // The antipassback setting is used directly as a byte count.
            CntVal[5].Text = tmp.ToString() + bytes;

            cardsize += tmp;

            // exp & act date
            switch (cdb.StoreActivationDate)
            {
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 2;
                    break;
                case 2:
                    tmp = 4;
                    break;
            }

            // The expiration size is kept apart from tmp so the two date sizes can be compared
            // below.
            int expSize = 0;
            switch (cdb.StoreExpirationDate)
            {
                case 0:
                    expSize = 0;
                    break;
                case 1:
                    expSize = 2;
                    break;
                case 2:
                    expSize = 4;
                    break;
            }

            // both dates take the larger of the two sizes
            if (expSize > tmp)
            {
                tmp = expSize;
            }
            // After these two checks both sizes equal the larger one; for example, activation 1 (2
            // bytes) and expiration 2 (4 bytes) both become 4, adding 8 to cardsize.
            if (tmp > expSize)
            {
                expSize = tmp;
            }
            CntVal[6].Text = tmp.ToString() + bytes;
            CntVal[7].Text = expSize.ToString() + bytes;
            cardsize = cardsize + tmp + expSize;

            // vacation date
            switch (cdb.StoreVacationDate)
            {
                // Vacation date takes 3 bytes when stored, 0 otherwise.
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 3;
                    break;
            }
            CntVal[8].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // upgrade date
            switch (cdb.StoreUpgradeDate)
            {
                // Upgrade date follows the same 0 or 3 byte rule.
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 3;
                    break;
            }
            CntVal[9].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // user levl
            tmp = cdb.NumberOfUserLevels;
            // The number of user levels is used directly as bytes.
            CntVal[10].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // use limit
            switch (cdb.StoreUseLimit)
            {
                // A stored use limit adds 2 bytes.
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 2;
                    break;
            }
            CntVal[11].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // timed antipassback
            switch (cdb.SupportTimedAntipassback)
            {
                // Timed antipassback adds 3 bytes when supported.
                case 0:
                    tmp = 0;
                    break;
                case 1:
                    tmp = 3;
                    break;
            }
            CntVal[12].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // time zone
            tmp = cdb.PrecisionAccessTimezones;
            // The timezone precision value is used directly as bytes.
            CntVal[13].Text = tmp.ToString() + bytes;
            cardsize += tmp;

            // TOTAL
            CntVal[15].Text = cardsize.ToString();

            // number of cards
            tmp = cdb.NumberOfCards;
            // Slots 15 and 17 show plain numbers without the bytes suffix.
            CntVal[17].Text = tmp.ToString();

            // TOTAL
            m_CardMemory = tmp * cardsize;
            // For example, 30 bytes per card and 1000 cards give 30000 bytes.
            CntVal[19].Text = m_CardMemory.ToString() + bytes;
        }

        [Localizable(false)]
        private void ClearSizes()
        {
            // Every value slot gets a placeholder, then slots 14, 16 and 18 are blanked because
            // their rows hold no value.
            for (int i = 0; i < 20; i++)
            {
                if (!DesignMode)
                {
                    CntVal[i].Text = ResConstants.CardDbSummaryNotApplicable;
                }
                else
                {
                    // In the designer a literal "(size)" is shown instead of the resource text.
                    CntVal[i].Text = "(size)";
                }
            }
            CntVal[14].Text = string.Empty;
            CntVal[16].Text = string.Empty;
            CntVal[18].Text = string.Empty;
        }

        /// <summary>
        /// Runs once when the control loads: finishes the captions, places all 40 labels and adds
        /// them to Controls.
        /// </summary>
        private void CardDBSummary_Load(object sender, EventArgs e)
        {
                        
            // initialize various variables
            if (!DesignMode)
            {
                // In the designer the "Design ..." captions stay, so the layout can be seen there.
                this.CreateLabelArray();
            }
            
            int x = 0;
            int y = 0;
            for (int i = 0; i < 20; i++)
            {
                // Rows 0–9 go in the left column at x=8 and rows 10–19 in the right at x=252, 18
                // px apart; for example, i=13 gives a caption at (252,59) and a value at (375,59).
                if (i < 10)
                {
                    y = i * 18;
                    x = 8;
                }
                else
                {
                    y = (i - 10) * 18;
                    x = 252;
                }

                CntName[i].Location = new Point(x, y + 5);
                CntName[i].Size = new Size(122, 16);
                CntVal[i].Location = new Point(x + 123, y + 5);
                CntVal[i].Size = new Size(100, 16);
                CntName[i].TextAlign = ContentAlignment.MiddleLeft;
                CntVal[i].TextAlign = ContentAlignment.MiddleRight;

                // CntLabels must hold at least 20 entries or this index throws.
                CntName[i].Text = CntLabels[i];
            }
            
            // Labels are added only after all positions and texts are set.
            for(int x_iter=0; x_iter < 20; ++x_iter )
            {
                this.Controls.Add(CntName[x_iter]);
                this.Controls.Add(CntVal[x_iter]);
            }

        }
        #endregion

    }
}
