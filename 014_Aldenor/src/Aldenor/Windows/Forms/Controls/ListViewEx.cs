/*
 * A details-view ListView that lets a caller edit single sub-item cells by laying a control of its
 * own over the cell. A mouse-up, or a double-click when DoubleClickActivation is set, is mapped to
 * a row and a column by GetSubItemAt. That method walks the columns in on-screen order read with
 * LVM_GETCOLUMNORDERARRAY, and the result raises SubItemClicked, from which a handler can call
 * StartEditing with its editor. StartEditing places that control over the cell and keeps the item,
 * the column and the old text in fields that EndEditing reads and clears. Enter or focus loss
 * accepts the edit; Escape, scrolling, resizing and header drag or resize discard it. Ending
 * raises SubItemEndEditing and then, unless cancelled, SubItemAfterEditing.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;
using Aldenor.Types;

namespace Aldenor.Windows.Forms.Controls
{
    public class ListViewEx : ListView
    {
        #region Instance Variables

        /// <summary>
        /// Pixel adjustments applied by GetSubItemBounds so the editor sits inside the cell; a
        /// 100x20 cell at (50,30) becomes 95x19 at (56,32).
        /// </summary>
        private const int ADJUST_EDITCELL_X_EXTRA = 6;
        private const int ADJUST_EDITCELL_Y_EXTRA = 2;
        private const int ADJUST_EDITCELL_WIDTH_EXTRA = -5;
        private const int ADJUST_EDITCELL_HEIGHT_EXTRA = -1;

        private System.ComponentModel.Container components = null;
        /// <summary>
        /// LVM_FIRST + 59 asks the list view for the display order of its columns; only
        /// GetColumnOrder sends it.
        /// </summary>
        private const int LVM_FIRST = 0x1000;
        private const int LVM_GETCOLUMNORDERARRAY = (LVM_FIRST + 59);
        private const int WM_HSCROLL = 0x0114;
        private const int WM_VSCROLL = 0x0115;
        private const int WM_SIZE = 0x0005;
        private const int WM_NOTIFY = 0x004E;
        /// <summary>
        /// Header notification codes: HDN_BEGINDRAG is -310, HDN_ITEMCHANGINGA -300,
        /// HDN_ITEMCHANGINGW -320. WndProc ends editing without accepting on any of them, since a
        /// moved or resized column would leave the editor over the wrong cell.
        /// </summary>
        private const int HDN_FIRST = (0 - 300);
        private const int HDN_BEGINDRAG = (HDN_FIRST - 10);
        private const int HDN_ITEMCHANGINGA = (HDN_FIRST - 0);
        private const int HDN_ITEMCHANGINGW = (HDN_FIRST - 20);

        /// <summary>
        /// When true, editing starts from OnDoubleClick instead of OnMouseUp.
        /// </summary>
        private bool _doubleClickActivation;
        /// <summary>
        /// _editingControl is null whenever no edit is active, and EndEditing returns early on
        /// that.
        /// </summary>
        private System.Windows.Forms.Control _editingControl;
        private System.Windows.Forms.ListViewItem _editItem;
        private int _editSubItem;
        /// <summary>
        /// Cell text from before the edit, used by OnSubItemAfterEditing to restore it when a
        /// handler cancels.
        /// </summary>
        private string _editOriginalText;

        #endregion

        #region Events Stuff

        public delegate void SubItemEventHandler(object sender, ListViewEx.SubItemEventArgs e);

        private SubItemEventHandler SubItemClickedEvent;
        public event SubItemEventHandler SubItemClicked
        {
            // Synchronized accessors lock on the instance while the delegate is combined, so
            // concurrent subscriptions do not lose handlers.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                SubItemClickedEvent = (SubItemEventHandler)Delegate.Combine(SubItemClickedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                SubItemClickedEvent = (SubItemEventHandler)Delegate.Remove(SubItemClickedEvent, value);
            }
        }

        private SubItemEventHandler SubItemBeginEditingEvent;
        /// <summary>
        /// Raised at the start of StartEditing, before the editor control is sized or shown.
        /// </summary>
        public event SubItemEventHandler SubItemBeginEditing
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                SubItemBeginEditingEvent = (SubItemEventHandler)Delegate.Combine(SubItemBeginEditingEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                SubItemBeginEditingEvent = (SubItemEventHandler)Delegate.Remove(SubItemBeginEditingEvent, value);
            }
        }

        public delegate void SubItemEndEditingEventHandler(object sender, ListViewEx.SubItemEndEditingEventArgs e);

        private SubItemEndEditingEventHandler SubItemEndEditingEvent;
        /// <summary>
        /// Raised by EndEditing before the cell is written; a handler can set Cancel to keep the
        /// old text or change DisplayText to alter what is written.
        /// </summary>
        public event SubItemEndEditingEventHandler SubItemEndEditing
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                SubItemEndEditingEvent = (SubItemEndEditingEventHandler)Delegate.Combine(SubItemEndEditingEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                SubItemEndEditingEvent = (SubItemEndEditingEventHandler)Delegate.Remove(SubItemEndEditingEvent, value);
            }
        }

        private SubItemEndEditingEventHandler SubItemAfterEditingEvent;
        /// <summary>
        /// Raised only after the new text is in the cell; setting Cancel here puts the old text
        /// back.
        /// </summary>
        public event SubItemEndEditingEventHandler SubItemAfterEditing
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                SubItemAfterEditingEvent = (SubItemEndEditingEventHandler)Delegate.Combine(SubItemAfterEditingEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                SubItemAfterEditingEvent = (SubItemEndEditingEventHandler)Delegate.Remove(SubItemAfterEditingEvent, value);
            }
        }

        #endregion

        #region WindowsAPICalls

        /// <summary>
        /// GetColumnOrder uses this overload with an unmanaged buffer passed as lParam.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        static extern IntPtr SendMessage(IntPtr hWnd, Int32 msg, IntPtr wPar, IntPtr lPar);
        [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Ansi)]
        static extern IntPtr SendMessage(IntPtr hWnd, int msg, int len, ref int[] order);

        #endregion

        public ListViewEx()
        {

            //This call is required by the Windows.Forms Designer.
            InitializeComponent();

            // Add any constructor code after InitializeComponent call
            this.View = System.Windows.Forms.View.Details;
        }

        override protected void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #endregion

        /// <summary>
        /// Gets / Sets whether double-click activated editing.
        /// </summary>
        public bool DoubleClickActivation
        {
            get
            {
                return this._doubleClickActivation;
            }
            set
            {
                this._doubleClickActivation = value;
            }
        }
       

        /// <summary>
        /// Gets the columns in display order.
        /// </summary>
        /// <returns>An int array.</returns>
        public int[] GetColumnOrder()
        {
            // One Int32 per column in unmanaged memory for the list view to fill. A zero reply
            // means failure, and the buffer is freed before null is returned. With three columns
            // and the second dragged to the front, the result is {1, 0, 2}.
            IntPtr lPar = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(Int32)) * this.Columns.Count);
            if (SendMessage(this.Handle, LVM_GETCOLUMNORDERARRAY, new IntPtr(this.Columns.Count), lPar).ToInt32() == 0)
            {
                Marshal.FreeHGlobal(lPar);
                return null;
            }

            int[] Order = new int[this.Columns.Count];
            Marshal.Copy(lPar, Order, 0, this.Columns.Count);

            Marshal.FreeHGlobal(lPar);

            return Order;
        }

        /// <summary>
        /// Finds the row by y alone, scanning from the first visible item down, so x is ignored and
        /// any point level with a row matches it. Returns null for an empty list or a point below
        /// the last item.
        /// </summary>
        public ListViewItem GetItemAtEx(int x, int y)
        {
            if (this.TopItem == null) return null;
            
            int start = this.TopItem.Index;
            for (int n = start; n < this.Items.Count; n++)
            {
                Rectangle itemRect = this.Items[n].GetBounds(ItemBoundsPortion.Entire);
                if (y >= itemRect.Y && y <= itemRect.Bottom)
                    return this.Items[n];
            }

            return null;
        }

        /// <summary>
        /// Returns ColumnHeader.Index of the cell under the point, or -1 when no row or column
        /// matches. It adds column widths in display order from the row's left edge, which is
        /// negative when scrolled sideways. Example: order {1,0,2}, widths 80, 50 and 60 for
        /// columns 0, 1 and 2, left edge 0, x = 100: column 1 spans 0-49 and column 0 spans 50-129,
        /// so 0 is returned.
        /// </summary>
        public int GetSubItemAt(int x, int y, out ListViewItem item)
        {
            item = GetItemAtEx(x, y);

            if (item != null)
            {
                int[] order = GetColumnOrder();

                Rectangle rcItem = item.GetBounds(ItemBoundsPortion.Entire);
                int subItemX = rcItem.Left;

                for (int n = 0; n < order.Length; n++)
                {
                    ColumnHeader colHeader = Columns[order[n]];
                    if (x < subItemX + colHeader.Width)
                        return colHeader.Index;
                    subItemX += colHeader.Width;
                }
            }

            return -1;
        }

        /// <summary>
        /// Adds the widths of the columns displayed before SubItem to the row's left edge to get
        /// the cell's x. The full row height is used, and the ADJUST constants then shrink the
        /// rectangle to fit the editor.
        /// </summary>
        public Rectangle GetSubItemBounds(ListViewItem Item, int SubItem)
        {
            int[] order = GetColumnOrder();

            Rectangle Result = Rectangle.Empty;

            if (SubItem >= order.Length)
                throw new IndexOutOfRangeException("SubItem " + Conversions.ToString(SubItem) + " out of range");

            if (Item == null)
                throw new ArgumentNullException("Item");

            Rectangle rcItem = Item.GetBounds(ItemBoundsPortion.Entire);
            int subItemX = rcItem.Left;

            ColumnHeader Col;

            int n;
            for (n = 0; n < order.Length; n++)
            {
                Col = Columns[order[n]];
                if (Col.Index == SubItem)
                    break;
                subItemX += Col.Width;
            }

            // After the break, n is the display position of SubItem, so Columns[order[n]] is that
            // same column.
            Result = new Rectangle(subItemX, rcItem.Top, Columns[order[n]].Width, rcItem.Height);
            Result.X += ADJUST_EDITCELL_X_EXTRA;
            Result.Y += ADJUST_EDITCELL_Y_EXTRA;
            Result.Width += ADJUST_EDITCELL_WIDTH_EXTRA;
            Result.Height += ADJUST_EDITCELL_HEIGHT_EXTRA;

            return Result;
        }


        /// <summary>
        /// Mirrors the Win32 NMHDR header that begins every WM_NOTIFY payload; only code is read.
        /// </summary>
        private struct NMHDR
        {
            public IntPtr hwndFrom;
            public Int32 idFrom;
            public Int32 code;
        }

        /// <summary>
        /// Any active edit is ended without accepting before the base list view handles the
        /// message, and every message is still passed on.
        /// </summary>
        protected override void WndProc(ref Message msg)
        {
            switch (msg.Msg)
            {
                case WM_HSCROLL:
                case WM_VSCROLL:
                case WM_SIZE:
                    EndEditing(false);
                    break;

                case WM_NOTIFY:

                    object hdrObject = Marshal.PtrToStructure(msg.LParam, typeof(NMHDR));
                    NMHDR hdr = hdrObject == null ? default(NMHDR) : (NMHDR)hdrObject;
                    if (hdr.code == HDN_BEGINDRAG || hdr.code == HDN_ITEMCHANGINGA || hdr.code == HDN_ITEMCHANGINGW)
                        EndEditing(false);
                    break;
            }

            base.WndProc(ref msg);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Base handlers run first, then the cell under the mouse is reported unless
            // double-click activation is on.
            base.OnMouseUp(e);

            if (DoubleClickActivation) return;

            EditSubitemAt(new Point(e.X, e.Y));
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);

            if (!DoubleClickActivation) return;

            // EventArgs carries no position, so the current cursor position is converted to client
            // coordinates.
            Point p = this.PointToClient(System.Windows.Forms.Cursor.Position);

            EditSubitemAt(p);
        }

        private void EditSubitemAt(Point p)
        {
            ListViewItem item = null;
            int subitem = GetSubItemAt(p.X, p.Y, out item);

            // SubItemClicked is raised only when the point falls inside a column of some row.
            if (subitem >= 0)
                OnSubItemClicked(new SubItemEventArgs(item, subitem));
        }


        protected void OnSubItemBeginEditing(SubItemEventArgs e)
        {
            {
                var withBlock = SubItemBeginEditingEvent;
                if (withBlock != null)
                    withBlock(this, e);
            }
        }

        protected void OnSubItemEndEditing(SubItemEndEditingEventArgs e)
        {
            {
                var withBlock = SubItemEndEditingEvent;
                if (withBlock != null)
                    withBlock(this, e);
            }
        }

        protected void OnSubItemAfterEditing(SubItemEndEditingEventArgs e)
        {
            {
                var withBlock = SubItemAfterEditingEvent;
                if (withBlock != null)
                {
                    withBlock(this, e);
                    // EndEditing calls this only when Cancel is false, so Cancel can only become
                    // true here through a handler; the text saved by StartEditing is then put
                    // back.
                    if (e.Cancel)
                        e.Item.SubItems[e.SubItem].Text = _editOriginalText;
                }
            }
        }

        protected void OnSubItemClicked(SubItemEventArgs e)
        {
            {
                var withBlock = this.SubItemClickedEvent;
                if (withBlock != null)
                    withBlock(this, e);
            }
        }

        /// <summary>
        /// Shows control c over the cell and records the edit. Returns without effect when SubItem
        /// is not below the item's sub-item count. The control may sit in any container, since its
        /// bounds are moved into c's parent coordinates.
        /// </summary>
        public void StartEditing(Control c, ListViewItem Item, int SubItem)
        {
            if (SubItem >= Item.SubItems.Count) return;
            
            OnSubItemBeginEditing(new SubItemEventArgs(Item, SubItem));

            Rectangle rc = GetSubItemBounds(Item, SubItem);
            // Clips the part scrolled off the left: X = -20 with width 100 becomes X = 0 with
            // width 80.
            if (rc.X < 0)
            {
                rc.Width += rc.X;
                rc.X = 0;
            }

            int lvWidth = this.Width;

            // The usable width leaves out the vertical scroll bar plus 2 pixels when the bar is
            // shown.
            if (IsVerticalScrollBarVisible(this))
            {
                int vscrollWidth = GetSystemMetrics(SM_CXVSCROLL);
                lvWidth -= (vscrollWidth + 2);
            }

            // Trims the right edge: with a usable width of 300, X = 250 and width 100 becomes
            // width 50.
            if (rc.X + rc.Width > lvWidth)
                rc.Width = lvWidth - rc.Left;

            //Calculate the absolute client position
            rc.Offset(this.Left, this.Top);

            // The rectangle, now in this control's parent coordinates, is shifted by the gap
            // between the two parents' screen origins into c's parent coordinates; with a shared
            // parent the shift is zero.
            Point origin = new Point(0, 0);
            Point p1 = this.Parent.PointToScreen(origin);
            Point p2 = c.Parent.PointToScreen(origin);

            rc.Offset(p1.X - p2.X, p1.Y - p2.Y);

            // In checkbox lists the editor is moved down 2 pixels and made 2 pixels shorter.
            if (this.CheckBoxes)
            {
                rc.Offset(0, 2);

                rc.Height -= 2;
            }
            
            _editOriginalText = Item.SubItems[SubItem].Text;
            c.Bounds = rc;
            c.Text = Item.SubItems[SubItem].Text;
            c.Visible = true;
            c.BringToFront();
            c.Focus();

            _editingControl = c;
            // These handlers are removed again in EndEditing, so each edit attaches them once.
            _editingControl.Leave += _editControl_Leave;
            _editingControl.KeyPress += _editControl_KeyPress;

            _editItem = Item;
            _editSubItem = SubItem;
        }

        private void _editControl_Leave(object sender, EventArgs e)
        {
            EndEditing(true);
        }
        private void _editControl_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Escape (27) ends the edit and discards the text, Enter (13) accepts it, and other
            // keys go to the editor as usual.
            switch (e.KeyChar)
            {
                case (char)27: ;
                    EndEditing(false);

                    break;
                
                case (char)13: ;
                    EndEditing(true);
                    break;
            }
        }

        /// <summary>
        /// Accepting makes DisplayText the editor's text with Cancel false; discarding makes it the
        /// current cell text with Cancel true. Changed compares DisplayText with the cell text, so
        /// a discarded edit always has Changed false.
        /// </summary>
        public void EndEditing(bool AcceptChanges)
        {
            if (_editingControl == null) return;

            SubItemEndEditingEventArgs e = new SubItemEndEditingEventArgs(
                _editItem,
                _editSubItem,
                SwString.IIf(AcceptChanges, _editingControl.Text, _editItem.SubItems[_editSubItem].Text),
                !AcceptChanges);
            e.Changed = !(Operators.CompareString(_editItem.SubItems[_editSubItem].Text, e.DisplayText, false) == 0);

            OnSubItemEndEditing(e);

            // A SubItemEndEditing handler may flip Cancel; only an edit that is not cancelled
            // writes the cell and raises SubItemAfterEditing.
            if (!e.Cancel)
            {
                _editItem.SubItems[_editSubItem].Text = e.DisplayText;
                OnSubItemAfterEditing(e);
            }

            // Handlers are detached before the control is hidden, so a Leave raised by hiding it
            // does not enter EndEditing again; this cleanup runs whether or not the edit was
            // cancelled.
            _editingControl.Leave -= _editControl_Leave;
            _editingControl.KeyPress -= _editControl_KeyPress;

            _editingControl.Visible = false;
            _editingControl = null;
            _editItem = null;
            _editSubItem = -1;
        }

        /// <summary>
        /// Event data holding the row and the column's ColumnHeader.Index, not its display
        /// position.
        /// </summary>
        public class SubItemEventArgs : EventArgs
        {
            #region Instance Variables

            private int _subItemIndex = -1;
            private ListViewItem _item = null;

            #endregion

            public SubItemEventArgs(ListViewItem item_Renamed, int subItem_Renamed)
            {
                this._subItemIndex = subItem_Renamed;
                this._item = item_Renamed;
            }

            public int SubItem
            {
                get
                {
                    return this._subItemIndex;
                }
            }

            public ListViewItem Item
            {
                get
                {
                    return this._item;
                }
            }
        }

        public class SubItemEndEditingEventArgs : SubItemEventArgs
        {

            #region Instance Variables

            private string _text = string.Empty;
            /// <summary>
            /// The constructor always overwrites the default of true with the value passed in.
            /// </summary>
            private bool _cancel = true;
            private bool _changed = false;

            #endregion

            public SubItemEndEditingEventArgs(ListViewItem item, int subItem, string display, bool cancel_Renamed) 
                : base(item, subItem)
            {
                this._text = display;
                this._cancel = cancel_Renamed;
            }

            public string DisplayText
            {
                get
                {
                    return this._text;
                }
                set
                {
                    this._text = value;
                }
            }

            public bool Cancel
            {
                get
                {
                    return this._cancel;
                }
                set
                {
                    this._cancel = value;
                }
            }

            public bool Changed
            {
                get
                {
                    return this._changed;
                }
                set
                {
                    this._changed = value;
                }
            }
        }


        #region API Calls

        [DllImport("user32", CharSet = CharSet.Auto)]
        static extern int GetWindowLong(IntPtr hwnd, int nIndex);
        const int WS_HSCROLL = 0x00100000;
        const int WS_VSCROLL = 0x00200000;
        const int GWL_STYLE = (-16);

        /// <summary>
        /// Reads the WS_VSCROLL style bit and returns false before the handle exists, since reading
        /// Handle would create it.
        /// </summary>
        static bool IsVerticalScrollBarVisible(Control ctrl)
        {
            if (!ctrl.IsHandleCreated) return false;
            
            int style = GetWindowLong(ctrl.Handle, GWL_STYLE);
            return ((style & WS_VSCROLL) != 0);
        }
        static bool IsHorizontalScrollBarVisible(Control ctrl)
        {
            if (!ctrl.IsHandleCreated) return false;
            
            int style = GetWindowLong(ctrl.Handle, GWL_STYLE);
            return ((style & WS_HSCROLL) != 0);
        }

        [DllImport("user32", CharSet = CharSet.Auto)]
        static extern int GetSystemMetrics(int nIndex);
        /// <summary>
        /// Index for the system width, in pixels, of a vertical scroll bar.
        /// </summary>
        const int SM_CXVSCROLL = 2;

        #endregion

    }

}
