// Stand-in for the ExListBox library (EXControls: a ListView with editable, check, image and control
// cells, and an image combo box), which no registry serves: a small replacement with only the
// members DorriRo calls, built on a plain owner-drawn ListView. A click on a cell of an
// EXEditableColumnHeader edits it in place (the column's control, else a TextBox; Enter or leaving
// it commits, Escape cancels); a click on a cell of an editable EXBoolColumnHeader toggles it. Each
// change raises ItemUpdated with the row as sender (a combo box editor raises it first with itself
// as sender), and Undo puts back the last change.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExListBox.EXControls
{
    public class EXColumnHeader : ColumnHeader
    {
        public EXColumnHeader(string text, int width) { Text = text; Width = width; }
    }

    public class EXEditableColumnHeader : EXColumnHeader
    {
        public EXEditableColumnHeader(string text, int width) : base(text, width) { }
        public EXEditableColumnHeader(string text, Control control, int width) : base(text, width) { MyControl = control; }
        /// <summary>The editor for this column's cells; null edits them in a TextBox.</summary>
        public Control MyControl { get; }
    }

    public class EXBoolColumnHeader : EXColumnHeader
    {
        public EXBoolColumnHeader(string text, Image trueImage, Image falseImage, int width) : base(text, width)
        {
            TrueImage = trueImage;
            FalseImage = falseImage;
        }
        public Image TrueImage { get; }
        public Image FalseImage { get; }
        public bool Editable { get; set; }
    }

    public class EXListViewItem : ListViewItem
    {
        public EXListViewItem(string text) : base(text) { }
    }

    /// <summary>A check cell, drawn with its column's true or false image.</summary>
    public class EXBoolListViewSubItem : ListViewItem.ListViewSubItem
    {
        private bool value;
        public EXBoolListViewSubItem(bool value) { BoolValue = value; }
        public bool BoolValue { get => value; set { this.value = value; Text = value.ToString(); } }
        public bool MyValue => BoolValue;
    }

    public class EXImageListViewSubItem : ListViewItem.ListViewSubItem
    {
        public EXImageListViewSubItem(Image image) { MyImage = image; }
        public Image MyImage { get; set; }
    }

    public class EXMultipleImagesListViewSubItem : ListViewItem.ListViewSubItem
    {
        public EXMultipleImagesListViewSubItem(ArrayList images) { MyImages = images; }
        /// <summary>The images drawn side by side; the row repaints when its text changes.</summary>
        public ArrayList MyImages { get; set; }
    }

    /// <summary>A cell that shows a control, placed over it by EXListView.AddControlToSubItem.</summary>
    public class EXControlListViewSubItem : ListViewItem.ListViewSubItem
    {
        public Control MyControl { get; set; }
    }

    public class EXListView : ListView
    {
        private readonly List<Control> hosted = new List<Control>();
        private readonly HashSet<Control> hooked = new HashSet<Control>();
        private TextBox textEditor;
        private Control editor;
        private ListViewItem editItem;
        private int editColumn;
        private ListViewItem.ListViewSubItem undoSub;
        private string undoText;
        private Image undoImage;
        private bool placing;

        public EXListView()
        {
            View = View.Details;
            FullRowSelect = true;
            OwnerDraw = true;
        }

        public event EventHandler ItemUpdated;
        /// <summary>Space kept between a cell's edge and the control or images in it.</summary>
        public int ControlPadding { get; set; } = 4;

        public void AddControlToSubItem(Control control, EXControlListViewSubItem subItem)
        {
            subItem.MyControl = control;
            hosted.Add(control);
        }

        /// <summary>Puts back the cell that the last edit or toggle changed.</summary>
        public void Undo()
        {
            if (undoSub is EXBoolListViewSubItem b) b.BoolValue = bool.Parse(undoText);
            else if (undoSub != null) undoSub.Text = undoText;
            if (undoSub is EXImageListViewSubItem i) i.MyImage = undoImage;
            undoSub = null;
        }

        private void Remember(ListViewItem.ListViewSubItem sub)
        {
            undoSub = sub;
            undoText = sub.Text;
            undoImage = (sub as EXImageListViewSubItem)?.MyImage;
        }

        private Rectangle CellBounds(ListViewItem item, int column) =>
            column == 0 ? new Rectangle(item.Bounds.X, item.Bounds.Y, Columns[0].Width, item.Bounds.Height) : item.SubItems[column].Bounds;

        /// <summary>Kept, not passed on: this control edits the cells, and the ListView's own label edit
        /// would take the focus from its editor.</summary>
        public new bool LabelEdit { get; set; }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ListViewItem item = e.Button == MouseButtons.Left ? GetItemAt(e.X, e.Y) : null;
            if (item == null) return;
            int col = Enumerable.Range(0, Math.Min(item.SubItems.Count, Columns.Count)).Where(i => CellBounds(item, i).Contains(e.Location)).DefaultIfEmpty(-1).First();
            if (col < 0) return;
            if (Columns[col] is EXBoolColumnHeader h && h.Editable && item.SubItems[col] is EXBoolListViewSubItem b)
            {
                Remember(b);
                b.BoolValue = !b.BoolValue;
                ItemUpdated?.Invoke(item, EventArgs.Empty);
            }
            else if (Columns[col] is EXEditableColumnHeader ed)
                StartEdit(item, col, ed.MyControl ?? (textEditor = textEditor ?? new TextBox()));
        }

        private void StartEdit(ListViewItem item, int column, Control control)
        {
            EndEdit(true);
            editItem = item;
            editColumn = column;
            editor = control;
            if (control.Parent != this) Controls.Add(control);
            if (hooked.Add(control))
            {
                control.Leave += (s, e) => EndEdit(true);
                control.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape) EndEdit(e.KeyCode == Keys.Enter); };
                if (control is ComboBox cb) cb.SelectionChangeCommitted += (s, e) => EndEdit(true);
            }
            string text = item.SubItems[column].Text;
            if (control is ComboBox combo) combo.SelectedIndex = combo.FindStringExact(text);
            if (!(control is ComboBox c2) || c2.DropDownStyle != ComboBoxStyle.DropDownList) control.Text = text;
            control.Bounds = CellBounds(item, column);
            control.Visible = true;
            control.Focus();
        }

        private void EndEdit(bool commit)
        {
            Control control = editor;
            if (control == null) return;
            editor = null;
            control.Visible = false;
            ListViewItem.ListViewSubItem sub = editItem.SubItems[editColumn];
            if (!commit || control.Text == sub.Text) return;
            if (control is EXComboBox combo) ItemUpdated?.Invoke(combo, EventArgs.Empty);
            Remember(sub);
            sub.Text = control.Text;
            if (sub is EXImageListViewSubItem img && (control as ComboBox)?.SelectedItem is EXComboBox.EXImageItem ii) img.MyImage = ii.MyImage;
            ItemUpdated?.Invoke(editItem, EventArgs.Empty);
        }

        protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e) => e.DrawDefault = true;

        protected override void OnDrawItem(DrawListViewItemEventArgs e)
        {
            e.DrawDefault = View != View.Details;
            if (placing || hosted.Count == 0 || !IsHandleCreated) return;
            placing = true;
            BeginInvoke((Action)PlaceControls);
        }

        protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
        {
            IEnumerable<Image> images = null;
            if (e.SubItem is EXBoolListViewSubItem b && Columns[e.ColumnIndex] is EXBoolColumnHeader h) images = new[] { b.BoolValue ? h.TrueImage : h.FalseImage };
            else if (e.SubItem is EXImageListViewSubItem i) images = new[] { i.MyImage };
            else if (e.SubItem is EXMultipleImagesListViewSubItem m) images = m.MyImages?.OfType<Image>() ?? new Image[0];
            if (images == null) { e.DrawDefault = true; return; }
            if ((e.ItemState & ListViewItemStates.Selected) != 0 && FullRowSelect) e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds);
            else e.DrawBackground();
            int size = Math.Max(1, e.Bounds.Height - 2), x = e.Bounds.X + ControlPadding;
            foreach (Image image in images.Where(im => im != null))
            {
                e.Graphics.DrawImage(image, x, e.Bounds.Y + 1, size, size);
                x += size + ControlPadding;
            }
        }

        /// <summary>Lays each hosted control over its cell, shows it only while its row is in view, and drops the
        /// controls of removed rows. Controls join the list only once it is shown, which keeps them above its rows under Mono.</summary>
        private void PlaceControls()
        {
            placing = false;
            var live = new HashSet<Control>();
            int top = TopItem?.Bounds.Top ?? 0;
            foreach (ListViewItem item in VirtualMode ? new ListViewItem[0] : Items.Cast<ListViewItem>())
                for (int i = 0; i < Math.Min(item.SubItems.Count, Columns.Count); i++)
                {
                    if (!(item.SubItems[i] is EXControlListViewSubItem sub) || sub.MyControl == null) continue;
                    Rectangle r = CellBounds(item, i);
                    r.Inflate(-ControlPadding / 2, -1);
                    if (sub.MyControl.Parent != this) Controls.Add(sub.MyControl);
                    sub.MyControl.Bounds = r;
                    sub.MyControl.Visible = r.Top >= top && r.Top < ClientSize.Height;
                    live.Add(sub.MyControl);
                }
            foreach (Control c in hosted.Where(c => !live.Contains(c)).ToList())
            {
                hosted.Remove(c);
                Controls.Remove(c);
            }
        }

        protected override void OnColumnWidthChanged(ColumnWidthChangedEventArgs e)
        {
            base.OnColumnWidthChanged(e);
            Invalidate();
        }
    }

    /// <summary>A combo box whose items may carry an image, drawn before their text.</summary>
    public class EXComboBox : ComboBox
    {
        public EXComboBox() { DrawMode = DrawMode.OwnerDrawFixed; }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0) return;
            object item = Items[e.Index];
            int x = e.Bounds.X;
            if (item is EXImageItem ii && ii.MyImage != null)
            {
                e.Graphics.DrawImage(ii.MyImage, x, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height);
                x += e.Bounds.Height + 2;
            }
            TextRenderer.DrawText(e.Graphics, item.ToString(), e.Font, new Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter);
            e.DrawFocusRectangle();
        }

        public class EXItem
        {
            public EXItem(string text) { Text = text; }
            public string Text { get; set; }
            public override string ToString() => Text;
        }

        public class EXImageItem : EXItem
        {
            public EXImageItem(Image image, string text) : base(text) { MyImage = image; }
            public Image MyImage { get; set; }
        }
    }
}
