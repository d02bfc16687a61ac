// Stand-in for the ObjectListView library (BrightIdeasSoftware), which no registry serves: a small
// replacement with only the members DorriRo calls, built on a plain ListView. Each row shows one
// object, each OLVColumn the object's property or field named by its AspectName (read by
// reflection). Rows can be filtered, sorted by a column and grouped by the sort column; a group's
// task is shown after its header and clicking the header raises GroupTaskClicked (under Mono
// ListView groups may not be drawn, so the list then shows the rows ungrouped).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public delegate bool RenderDelegate(EventArgs e, Graphics g, Rectangle r, object rowObject);
    public delegate object GroupKeyGetterDelegate(object rowObject);

    public class OLVColumn : ColumnHeader
    {
        public OLVColumn() { }
        public OLVColumn(string title, string aspect) { Text = title; AspectName = aspect; }

        public string AspectName { get; set; }
        /// <summary>Paints the cell itself (the list must be OwnerDraw); returning False draws it as text.</summary>
        public RenderDelegate RendererDelegate { get; set; }
        /// <summary>The key rows are grouped by when this is the sort column; null groups by the aspect.</summary>
        public GroupKeyGetterDelegate GroupKeyGetter { get; set; }

        /// <summary>The aspect of a row: a public property or field, or a dotted path of them.</summary>
        public object GetValue(object row)
        {
            if (string.IsNullOrEmpty(AspectName)) return null;
            foreach (string name in AspectName.Split('.'))
            {
                if (row == null) return null;
                Type t = row.GetType();
                PropertyInfo p = t.GetProperty(name, BindingFlags.Public | BindingFlags.Instance, null, null, Type.EmptyTypes, null);
                FieldInfo f = p == null ? t.GetField(name) : null;
                if (p == null && f == null) return null;
                row = p != null ? p.GetValue(row, null) : f.GetValue(row);
            }
            return row;
        }

        public string GetStringValue(object row) => Convert.ToString(GetValue(row)) ?? "";
    }

    public class OLVListItem : ListViewItem
    {
        public OLVListItem(object rowObject) { RowObject = rowObject; }
        public object RowObject { get; }
    }

    public class OLVGroup
    {
        public OLVGroup(object key, string header) { Key = key; Header = header; }
        public object Key { get; }
        public string Header { get; set; }
        /// <summary>Text of the group's task link; null shows none.</summary>
        public string Task { get; set; }
    }

    public class CreateGroupsEventArgs : EventArgs
    {
        public CreateGroupsEventArgs(IList<OLVGroup> groups) { Groups = groups; }
        public IList<OLVGroup> Groups { get; }
    }

    public class GroupTaskClickedEventArgs : EventArgs
    {
        public GroupTaskClickedEventArgs(OLVGroup group) { Group = group; }
        public OLVGroup Group { get; }
    }

    public interface IModelFilter
    {
        bool Filter(object modelObject);
    }

    /// <summary>Keeps the rows in which any column's text contains the given text, ignoring case.</summary>
    public class TextMatchFilter : IModelFilter
    {
        private readonly ObjectListView olv;
        private readonly string text;

        public TextMatchFilter(ObjectListView olv, string text) { this.olv = olv; this.text = text ?? ""; }

        public bool Filter(object modelObject) =>
            text.Length == 0 || olv.Columns.OfType<OLVColumn>().Any(c => c.GetStringValue(modelObject).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0);
    }

    public class ObjectListView : ListView, ISupportInitialize
    {
        private List<object> objects = new List<object>();
        private IModelFilter modelFilter;
        private bool useFiltering, building;
        private OLVColumn sortColumn;
        private SortOrder sortOrder = SortOrder.None;

        public event EventHandler SelectionChanged;
        public event EventHandler<CreateGroupsEventArgs> AboutToCreateGroups;
        public event EventHandler<GroupTaskClickedEventArgs> GroupTaskClicked;

        public Color AlternateRowBackColor { get; set; } = Color.Empty;
        public bool UseAlternatingBackColors { get; set; }
        public int RowHeight => Font.Height + 4;

        public IModelFilter ModelFilter { get => modelFilter; set { modelFilter = value; BuildList(); } }
        public bool UseFiltering { get => useFiltering; set { useFiltering = value; BuildList(); } }

        public OLVColumn GetColumn(int index) => (OLVColumn)Columns[index];

        public void SetObjects(IEnumerable modelObjects)
        {
            objects = modelObjects == null ? new List<object>() : modelObjects.Cast<object>().ToList();
            BuildList();
        }

        /// <summary>Sorts by the column whose aspect or title is columnName.</summary>
        public void Sort(string columnName)
        {
            sortColumn = Columns.OfType<OLVColumn>().FirstOrDefault(c => c.AspectName == columnName || c.Text == columnName);
            sortOrder = SortOrder.Ascending;
            BuildList();
        }

        /// <summary>Remakes every row from the objects, keeping the selection.</summary>
        public void BuildList()
        {
            var selected = new HashSet<object>(SelectedObjects.Cast<object>());
            IEnumerable<object> rows = objects.Where(o => !useFiltering || modelFilter == null || modelFilter.Filter(o));
            if (sortColumn != null && sortOrder != SortOrder.None)
            {
                Func<object, object> key = o => sortColumn.GetValue(o);
                rows = sortOrder == SortOrder.Ascending ? rows.OrderBy(key, Comparer<object>.Default) : rows.OrderByDescending(key, Comparer<object>.Default);
            }
            List<OLVListItem> items = rows.Select(MakeItem).ToList();
            building = true;
            BeginUpdate();
            Items.Clear();
            Groups.Clear();
            if (ShowGroups && Columns.Count > 0) MakeGroups(items);
            for (int i = 0; i < items.Count; i++)
                if (UseAlternatingBackColors && i % 2 == 1) items[i].BackColor = AlternateRowBackColor;
            Items.AddRange(items.ToArray());
            foreach (OLVListItem item in items) item.Selected = selected.Contains(item.RowObject);
            EndUpdate();
            building = false;
        }

        private OLVListItem MakeItem(object row)
        {
            var item = new OLVListItem(row);
            for (int i = 0; i < Columns.Count; i++)
            {
                string text = Columns[i] is OLVColumn c ? c.GetStringValue(row) : "";
                if (i == 0) item.Text = text; else item.SubItems.Add(text);
            }
            return item;
        }

        private void MakeGroups(List<OLVListItem> items)
        {
            OLVColumn col = sortColumn ?? GetColumn(0);
            Func<OLVListItem, object> key = i => col.GroupKeyGetter != null ? col.GroupKeyGetter(i.RowObject) : col.GetValue(i.RowObject);
            var byKey = items.GroupBy(key).OrderBy(g => g.Key, Comparer<object>.Default).ToList();
            var groups = byKey.Select(g => new OLVGroup(g.Key, Convert.ToString(g.Key))).ToList();
            AboutToCreateGroups?.Invoke(this, new CreateGroupsEventArgs(groups));
            for (int i = 0; i < groups.Count; i++)
            {
                var lvg = new ListViewGroup(groups[i].Task == null ? groups[i].Header : groups[i].Header + "    [" + groups[i].Task + "]") { Tag = groups[i] };
                Groups.Add(lvg);
                foreach (OLVListItem item in byKey[i]) item.Group = lvg;
            }
        }

        public OLVListItem SelectedItem => SelectedItems.Count == 1 ? (OLVListItem)SelectedItems[0] : null;
        public object SelectedObject => SelectedItem?.RowObject;

        /// <summary>The objects of the selected rows; setting selects the rows of those objects (Nothing clears).</summary>
        public IList SelectedObjects
        {
            get => SelectedItems.Cast<OLVListItem>().Select(i => i.RowObject).ToList();
            set
            {
                var wanted = new HashSet<object>(value == null ? new object[0] : value.Cast<object>());
                foreach (OLVListItem item in Items) item.Selected = wanted.Contains(item.RowObject);
            }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (!building) SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnColumnClick(ColumnClickEventArgs e)
        {
            base.OnColumnClick(e);
            var col = Columns[e.Column] as OLVColumn;
            sortOrder = col == sortColumn && sortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            sortColumn = col;
            BuildList();
        }

        /// <summary>A click just above a group's first row is a click on its header, and so on its task.</summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!ShowGroups || GetItemAt(e.X, e.Y) != null) return;
            ListViewGroup hit = Groups.Cast<ListViewGroup>().Where(g => g.Items.Count > 0)
                .Select(g => new { g, top = g.Items[0].Bounds.Top })
                .Where(x => x.top >= e.Y && x.top - e.Y <= 3 * Font.Height).OrderBy(x => x.top).Select(x => x.g).FirstOrDefault();
            if (hit?.Tag is OLVGroup group && group.Task != null) GroupTaskClicked?.Invoke(this, new GroupTaskClickedEventArgs(group));
        }

        protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e) => e.DrawDefault = true;

        protected override void OnDrawItem(DrawListViewItemEventArgs e) => e.DrawDefault = View != View.Details;

        protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
        {
            RenderDelegate render = (Columns[e.ColumnIndex] as OLVColumn)?.RendererDelegate;
            if (render == null || !(e.Item is OLVListItem item)) { e.DrawDefault = true; return; }
            e.DrawBackground();
            e.DrawDefault = !render(e, e.Graphics, e.Bounds, item.RowObject);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>The same list: rows are held as ordinary items, so VirtualMode is only remembered.</summary>
    public class FastObjectListView : ObjectListView
    {
        public new bool VirtualMode { get; set; }
    }
}
