/*
 * A fixed 600 by 400 window filled by one read-only, multi-line, Courier New text box with both
 * scroll bars; tbxResponse is internal, so code in this assembly can set its text.
 */
using System.Windows.Forms;

namespace AmplifierControl
{
    /// <summary>
    /// Shows a help text from the amplifier.
    /// </summary>
    public class HelpForm : Form
    {
        internal TextBox tbxResponse;

        public HelpForm()
        {
            tbxResponse = new TextBox();
            tbxResponse.Multiline = true;
            tbxResponse.ReadOnly = true;
            tbxResponse.ScrollBars = ScrollBars.Both;
            tbxResponse.Font = new System.Drawing.Font("Courier New", 9F);
            tbxResponse.Dock = DockStyle.Fill;
            Controls.Add(tbxResponse);
            ClientSize = new System.Drawing.Size(600, 400);
        }
    }
}
