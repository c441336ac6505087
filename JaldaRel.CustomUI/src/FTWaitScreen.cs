/*
 * A small fixed tool window with no control box, showing a centred "Please wait..." label. Show
 * paints it at once. OnFormClosing refuses user closes until ForceClose is set, and setting
 * ForceClose also closes the window if it is visible.
 */
using System.Drawing;
using System.Windows.Forms;

namespace JaldaRel.CustomUI
{
    /// <summary>
    /// A modeless "please wait" window shown over its owner while a long task runs. The user cannot
    /// close it; setting ForceClose closes it.
    /// </summary>
    public class FTWaitScreen : Form
    {
        private bool forceClose;

        public FTWaitScreen()
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(220, 60);
            Text = Application.ProductName;
            Controls.Add(new Label { Text = "Please wait...", Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
        }

        public bool ForceClose
        {
            get { return forceClose; }
            set
            {
                // Setting ForceClose true on a hidden window only records the flag, so a later
                // close is allowed to go through.
                forceClose = value;
                if (forceClose && Visible)
                {
                    Close();
                }
            }
        }

        public new void Show(IWin32Window owner)
        {
            base.Show(owner);
            // Refresh paints the label straight away, so it shows even if the caller goes straight
            // into work without pumping messages.
            Refresh();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // WinForms reports UserClosing both for the user's close and for a Close call from
            // code, so either one is cancelled until ForceClose is true. Other reasons, such as
            // the owner closing or Windows shutting down, always go through.
            e.Cancel = !forceClose && e.CloseReason == CloseReason.UserClosing;
            base.OnFormClosing(e);
        }
    }
}
