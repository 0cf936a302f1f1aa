using System.Drawing;
using System.Windows.Forms;

namespace hr_base.csharpdll
{
    public partial class TrackCom
    {
        private System.ComponentModel.IContainer components;
        private Control BindControl;
        private Point ComStartPoint;
        private bool ComDragFlag;
        private int SelDragDirect = -1;
        private Rectangle[] rect = new Rectangle[8];

        /// <summary>
        /// The 6x6 handles: top-left, top, top-right, left, right, bottom-left, bottom, bottom-right.
        /// </summary>
        private void SetRect()
        {
            int cx = (Width - 6) / 2, cy = (Height - 6) / 2, r = Width - 6, b = Height - 6;
            rect[0] = new Rectangle(0, 0, 6, 6);
            rect[1] = new Rectangle(cx, 0, 6, 6);
            rect[2] = new Rectangle(r, 0, 6, 6);
            rect[3] = new Rectangle(0, cy, 6, 6);
            rect[4] = new Rectangle(r, cy, 6, 6);
            rect[5] = new Rectangle(0, b, 6, 6);
            rect[6] = new Rectangle(cx, b, 6, 6);
            rect[7] = new Rectangle(r, b, 6, 6);
        }

        private void TrackCom_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.DrawRectangle(Pens.Gray, 2, 2, Width - 5, Height - 5);
            foreach (Rectangle r in rect)
            {
                e.Graphics.FillRectangle(Brushes.White, r);
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width - 1, r.Height - 1);
            }
        }
    }
}
