/*
 * Tree view that drops one window message before default handling and, while IgnoreEvents is true,
 * does not raise BeforeCheck.
 */
using System;
using System.Windows.Forms;

namespace JaldaRel.CustomUI
{
    public class FTTreeView : TreeView
    {
        #region Public Property
        bool ignoreEvents;
        public bool IgnoreEvents
        {
            get { return ignoreEvents; }
            set { ignoreEvents = value; }
        }
        #endregion

        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            if (m.Msg == 515)
            {
                //suppress double-click messages.
                m.Result = IntPtr.Zero;
                return;
            }
            base.WndProc(ref m);
        }

        /// <summary>
        /// Without the base call, BeforeCheck subscribers never see the event and so cannot cancel
        /// the check.
        /// </summary>
        protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            if (IgnoreEvents)
            {
                return;
            }
            base.OnBeforeCheck(e);
        }
    }
}
