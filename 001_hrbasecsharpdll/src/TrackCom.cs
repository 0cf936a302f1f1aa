/*
 * Wraps an existing control in a Label frame with a 6-pixel margin on every side so the user can
 * drag it to move it or drag its edges and corners to resize it. The constructor reparents the
 * control into the frame, and Dispose hands it back to the frame's parent at the same screen spot.
 * Mouse events from both the frame and the wrapped control feed one drag state: MouseDown records
 * the grab point, MouseMove either picks a handle and cursor or applies the drag, and MouseUp ends
 * it. Resizing the frame keeps the wrapped control 12 pixels smaller in each dimension.
 */
using System;
using System.Windows.Forms;

namespace hr_base.csharpdll
{
    public partial class TrackCom : Label
    {
        public Control GetBindCtrl()
        {
            return BindControl;
        }

        public TrackCom(Control cont)
        {
            components = null;

            // The frame takes the control's place in the same parent and grows outward by 6 pixels
            // on each side, so a 100x20 control at (50,30) gets a 112x32 frame at (44,24).
            this.Parent = cont.Parent;
            Top = cont.Top - 6;
            Left = cont.Left - 6;
            Width = cont.Width + 12;
            Height = cont.Height + 12;
            this.BringToFront();
            this.KeyPress += TrackCom_KeyPress;
            this.MouseUp += TrackCom_MouseUp;
            this.Paint += TrackCom_Paint;
            this.KeyDown += TrackCom_KeyDown;
            this.MouseMove += TrackCom_MouseMove;
            this.MouseDown += TrackCom_MouseDown;
            this.Move += TrackCom_Move;
            this.Resize += TrackCom_Resize;

            BindControl = cont;
            // The control must sit inside the frame at (6,6) so the frame's margin surrounds it
            // exactly.
            BindControl.Parent = this;
            BindControl.Top = 6;
            BindControl.Left = 6;
            SetRect();
            BindControl.KeyPress += TrackCom_KeyPress;
            BindControl.MouseUp += TrackCom_MouseUp;
            BindControl.KeyDown += TrackCom_KeyDown;
            BindControl.MouseMove += TrackCom_MouseMove;
            BindControl.MouseDown += TrackCom_MouseDown;
        }

        protected override void Dispose(bool disposing)
        {
            // Undoes the constructor's reparenting by putting the control back at the frame's
            // position plus the 6-pixel margin.
            BindControl.Parent = Parent;
            BindControl.Top = Top + 6;
            BindControl.Left = Left + 6;

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void SetBindSize()
        {
            if (BindControl != null)
            {
                BindControl.Width = Width - 12;
                BindControl.Height = Height - 12;
            }
        }

        /// <summary>
        /// During a drag, a key press moves the frame to the stored grab point and ends the drag.
        /// </summary>
        private void TrackCom_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (ComDragFlag)
            {
                Left = ComStartPoint.X;
                Top = ComStartPoint.Y;
                ComDragFlag = false;
            }
        }

        private void TrackCom_KeyDown(object sender, KeyEventArgs e)
        {
        }

        private void ChangeWidth(int X)
        {
            int tp;
            // The new width is the old width plus how far the mouse moved since the last step.
            // With width 100, grab X 95 and mouse X 110, it becomes 115. The grab point then moves
            // to 110 because the right edge follows the mouse. The result must stay above 12 so
            // the margins fit.
            if (((tp = Width - ComStartPoint.X + X) > 12) && (tp < int.MaxValue))
            {
                Width = tp;
                ComStartPoint.X = X;
            }
        }

        private void ChangeHeight(int Y)
        {
            int tp;
            if (((tp = Height - ComStartPoint.Y + Y) > 12) && (tp < int.MaxValue))
            {
                Height = tp;
                ComStartPoint.Y = Y;
            }
        }

        private void ChangeTop(int Y)
        {
            int tp;
            int bm = Bottom;
            // The left and top edges move while the right and bottom edges stay fixed. The grab
            // point is not updated because the frame's origin moves along with the mouse. The edge
            // must stay more than 12 pixels short of the opposite edge.
            if ((tp = Top - ComStartPoint.Y + Y) < bm - 12)
            {
                Top = tp;
                Height = bm - Top;
            }
        }

        private void ChangeLeft(int X)
        {
            int tp;
            int right = Right;
            if ((tp = Left - ComStartPoint.X + X) < right - 12)
            {
                Left = tp;
                Width = right - Left;
            }
        }

        private void TrackCom_MouseDown(object sender, MouseEventArgs e)
        {
            ComStartPoint.X = e.X;
            ComStartPoint.Y = e.Y;
            ComDragFlag = true;
        }

        private void TrackCom_MouseMove(object sender, MouseEventArgs e)
        {
            if (ComDragFlag == true)
            {
                switch (SelDragDirect)
                {
                    // A value of -1 means the whole frame is being moved. Only the position
                    // changes, and the grab point stays valid because the frame moves under the
                    // cursor.
                    case -1: { Left = Left - ComStartPoint.X + e.X; Top = Top - ComStartPoint.Y + e.Y; } break;
                    case 0: { ChangeLeft(e.X); ChangeTop(e.Y); } break;
                    case 1: { ChangeTop(e.Y); } break;
                    case 2: { ChangeWidth(e.X); ChangeTop(e.Y); } break;
                    case 3: { ChangeLeft(e.X); } break;
                    case 4: { ChangeWidth(e.X); } break;
                    case 5: { ChangeLeft(e.X); ChangeHeight(e.Y); } break;
                    case 6: { ChangeHeight(e.Y); } break;
                    case 7: { ChangeWidth(e.X); ChangeHeight(e.Y); } break;
                    default:
                        break;
                }
            }
            else
            {
                // While no button is held, the handles are tested in order and the first hit sets
                // the drag direction and cursor. A miss on all of them leaves -1, which means the
                // whole frame will be moved.
                SelDragDirect = -1;
                if (rect[0].Contains(e.X, e.Y)) { SelDragDirect = 0; this.Cursor = Cursors.SizeNWSE; return; }
                if (rect[1].Contains(e.X, e.Y)) { SelDragDirect = 1; this.Cursor = Cursors.SizeNS; return; }
                if (rect[2].Contains(e.X, e.Y)) { SelDragDirect = 2; this.Cursor = Cursors.SizeNESW; return; }
                if (rect[3].Contains(e.X, e.Y)) { SelDragDirect = 3; this.Cursor = Cursors.SizeWE; return; }
                if (rect[4].Contains(e.X, e.Y)) { SelDragDirect = 4; this.Cursor = Cursors.SizeWE; return; }
                if (rect[5].Contains(e.X, e.Y)) { SelDragDirect = 5; this.Cursor = Cursors.SizeNESW; return; }
                if (rect[6].Contains(e.X, e.Y)) { SelDragDirect = 6; this.Cursor = Cursors.SizeNS; return; }
                if (rect[7].Contains(e.X, e.Y)) { SelDragDirect = 7; this.Cursor = Cursors.SizeNWSE; return; }

                this.Cursor = Cursors.SizeAll;
            }
        }

        private void TrackCom_MouseUp(object sender, MouseEventArgs e)
        {
            if (ComDragFlag)
            {
                ComDragFlag = false;
            }
        }

        private void TrackCom_Move(object sender, EventArgs e)
        {
            // Keeps the wrapped control's size in step with the frame.
            SetBindSize();
        }

        private void TrackCom_Resize(object sender, EventArgs e)
        {
            // SetRect runs again on every resize, the same call the constructor makes before any
            // handle is tested.
            SetRect();
            SetBindSize();
        }

    }
}
