// Stand-in for the FileDialogExtenders library (a UserControl shown inside the Windows open or save
// file dialog), which no registry serves: a small replacement with only the members DorriRo calls.
// A plain file dialog can't host a control here, so ShowDialog opens a small form with the control
// on the right and a path box, Browse (the OpenFileDialog or SaveFileDialog, opened at once), OK
// and Cancel on the left. Each path chosen raises EventFileNameChanged; OK hands back the path in
// FileDlgFileName and DialogResult.OK.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Win32Types
{
    public enum FileDialogType { OpenFileDialog, SaveFileDialog }
    /// <summary>Details is the only view DorriRo asks for; the dialogs here have no view to set.</summary>
    public enum FolderViewMode { Details }
}

namespace FileDialogExtenders
{
    /// <summary>Right, beside the dialog, is the only place DorriRo puts the control.</summary>
    public enum AddonWindowLocation { Right }

    public delegate void PathChangedEventHandler(IWin32Window sender, string filePath);

    public static class FileDialogPlaces
    {
        /// <summary>Adds the places (folder paths, or special-folder numbers) to the dialog's custom places.</summary>
        public static void SetPlaces(FileDialog dialog, params object[] places)
        {
            foreach (object place in places)
            {
                string path = !(place is int id) ? Convert.ToString(place) :
                    Enum.IsDefined(typeof(Environment.SpecialFolder), id) ? Environment.GetFolderPath((Environment.SpecialFolder)id) : null;
                if (!string.IsNullOrEmpty(path)) dialog.CustomPlaces.Add(path);
            }
        }
    }

    public class FileDialogControlBase : UserControl
    {
        private Button okButton;
        private bool enableOk = true;

        public event PathChangedEventHandler EventFileNameChanged;

        public Win32Types.FileDialogType FileDlgType { get; set; }
        public string FileDlgCaption { get; set; }
        public string FileDlgFilter { get; set; }
        public string FileDlgInitialDirectory { get; set; }
        public string FileDlgFileName { get; set; } = "";
        public string FileDlgDefaultExt { get; set; }
        public bool FileDlgCheckFileExists { get; set; }
        public string FileDlgOkCaption { get; set; } = "&OK";
        public Win32Types.FolderViewMode FileDlgDefaultViewMode { get; set; }
        public AddonWindowLocation FileDlgStartLocation { get; set; }
        public bool FileDlgEnableOkBtn { get => enableOk; set { enableOk = value; if (okButton != null) okButton.Enabled = value; } }

        /// <summary>The file dialog that Browse opens; made by ShowDialog before OnPrepareMSDialog.</summary>
        public FileDialog MSDialog { get; private set; }

        /// <summary>Copies the FileDlg properties to MSDialog; overrides adjust it before or after.</summary>
        protected virtual void OnPrepareMSDialog()
        {
            MSDialog.Filter = FileDlgFilter;
            MSDialog.InitialDirectory = FileDlgInitialDirectory;
            MSDialog.FileName = FileDlgFileName;
            MSDialog.DefaultExt = FileDlgDefaultExt;
            MSDialog.CheckFileExists = FileDlgCheckFileExists;
            if (FileDlgCaption != null) MSDialog.Title = FileDlgCaption;
        }

        public DialogResult ShowDialog()
        {
            MSDialog = FileDlgType == Win32Types.FileDialogType.SaveFileDialog ? (FileDialog)new SaveFileDialog() : new OpenFileDialog();
            OnPrepareMSDialog();
            var path = new TextBox { Left = 8, Top = 8, Width = 260, Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            var browse = new Button { Text = "&Browse...", Left = 8, Top = 36, Width = 90 };
            okButton = new Button { Text = FileDlgOkCaption, DialogResult = DialogResult.OK, Left = 8, Top = Height - 34, Width = 90, Enabled = enableOk, Anchor = AnchorStyles.Bottom | AnchorStyles.Left };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 104, Top = Height - 34, Width = 90, Anchor = AnchorStyles.Bottom | AnchorStyles.Left };
            Dock = DockStyle.Right;
            using (var host = new Form { Text = MSDialog.Title, ClientSize = new Size(Width + 280, Height), AcceptButton = okButton, CancelButton = cancel, StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false, ShowInTaskbar = false })
            {
                host.Controls.AddRange(new Control[] { path, browse, okButton, cancel, this });
                path.Text = Path.Combine(FileDlgInitialDirectory ?? "", FileDlgFileName ?? "");
                path.TextChanged += (s, e) => { if (File.Exists(path.Text)) EventFileNameChanged?.Invoke(this, path.Text); };
                browse.Click += (s, e) =>
                {
                    if (MSDialog.ShowDialog(host) != DialogResult.OK) return;
                    path.Text = MSDialog.FileName;
                    if (!File.Exists(path.Text)) EventFileNameChanged?.Invoke(this, path.Text);
                };
                host.Shown += (s, e) => browse.PerformClick();
                DialogResult result = host.ShowDialog();
                if (result == DialogResult.OK) FileDlgFileName = path.Text;
                host.Controls.Remove(this);
                okButton = null;
                return result;
            }
        }
    }
}
