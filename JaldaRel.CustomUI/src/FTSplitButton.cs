using System;
using System.Windows.Forms;

namespace JaldaRel.CustomUI
{
    /// <summary>
    /// A button that opens its ContextMenuStrip below itself when clicked.
    /// </summary>
    public class FTSplitButton : Button
    {
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (ContextMenuStrip != null)
            {
                ContextMenuStrip.Show(this, 0, Height);
            }
        }
    }
}
