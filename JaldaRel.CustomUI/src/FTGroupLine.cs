/*
 * Panel that draws its Text in blue at the left, vertically centred, followed by an etched
 * horizontal rule that runs from 4 pixels past the text to the right edge of the clip rectangle.
 */
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace JaldaRel.CustomUI
{
    public class FTGroupLine : Panel
    {
        [BrowsableAttribute(true)]
        [EditorBrowsableAttribute(EditorBrowsableState.Always)]
        [BindableAttribute(true)]
        public override string Text { get; set; }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            Rectangle rect = e.ClipRectangle;
            Graphics g = e.Graphics;
            string text = Text;
            Size sizeText = TextRenderer.MeasureText(text, Font);
            TextRenderer.DrawText(g, text, Font, new Point(0, Height / 2 - sizeText.Height / 2), Color.Blue);
            // The shadow line lies one pixel below the face line. With Height 20 and text height
            // 14, the text starts at y 3 and the lines sit at y 11 and 10.
            g.DrawLine(SystemPens.ButtonShadow, sizeText.Width + 4, Height / 2 + 1, rect.Right, Height / 2 + 1);
            g.DrawLine(SystemPens.ButtonFace, sizeText.Width + 4, Height / 2, rect.Right, Height / 2);
        }
    }
}
