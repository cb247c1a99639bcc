/*
 * Builds a dialog in code that shows the given warnings, one per line, in a read-only scrolling
 * box above a question and two buttons. Each button sets its own DialogResult, Yes or No, which
 * closes the form when it is shown with ShowDialog, and the caller reads that result.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Lists the controller limits a card's access groups exceed and asks whether the card is
    /// saved anyway: Yes saves it (without download), No returns to the card.
    /// </summary>
    public class CardAccessGroupValidationNotice : Form
    {
        public CardAccessGroupValidationNotice(List<string> warnings)
        {
            Name = "CardAccessGroupValidationNotice";
            Text = "Card Validation";
            StartPosition = FormStartPosition.CenterParent;
            Width = 480;
            Height = 320;

            var textBoxWarnings = new TextBox
            {
                Name = "_textBoxWarnings",
                Multiline = true,
                ReadOnly = true,
                ScrollBars = ScrollBars.Vertical,
                Dock = DockStyle.Fill,
                Text = string.Join("\r\n", warnings)
            };
            var labelQuestion = new Label
            {
                Name = "_labelQuestion",
                Text = "Save the card anyway? It will not be downloaded to the controllers.",
                Dock = DockStyle.Bottom,
                AutoSize = false,
                Height = 36
            };
            var buttonYes = new Button { Name = "_buttonYes", Text = "Yes", DialogResult = DialogResult.Yes, Dock = DockStyle.Bottom };
            var buttonNo = new Button { Name = "_buttonNo", Text = "No", DialogResult = DialogResult.No, Dock = DockStyle.Bottom };
            // Controls added later are docked first, so No sits at the very bottom, Yes above it
            // and the question above Yes, while the Fill text box takes the space left; changing
            // the order moves them.
            Controls.Add(textBoxWarnings);
            Controls.Add(labelQuestion);
            Controls.Add(buttonYes);
            Controls.Add(buttonNo);
            // Enter presses Yes and Escape presses No.
            AcceptButton = buttonYes;
            CancelButton = buttonNo;
        }
    }
}
