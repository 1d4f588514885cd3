// Stand-in for Windows' Explorer.exe, which the activation manager (010 Presenter) starts with a folder's path (the
// activation folder). It shows the folder's subfolders and files, with date, type and size, in a window. The whole
// command line is the folder, so an unquoted path with spaces still names one folder.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Explorer
{
    public static class Explorer
    {
        [STAThread]
        public static int Main(string[] args)
        {
            DirectoryInfo folder = new DirectoryInfo(string.Join(" ", args));
            if (!folder.Exists)
            {
                MessageBox.Show(string.Format("{0} is not accessible.", folder.FullName), "Explorer", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return 1;
            }
            Form window = new Form();
            window.Text = folder.FullName;
            window.Size = new Size(640, 400);
            ListView list = new ListView();
            list.View = View.Details;
            list.Dock = DockStyle.Fill;
            list.Columns.Add("Name", 260);
            list.Columns.Add("Date modified", 140);
            list.Columns.Add("Type", 120);
            list.Columns.Add("Size", 80, HorizontalAlignment.Right);
            foreach (DirectoryInfo sub in folder.GetDirectories())
            {
                list.Items.Add(new ListViewItem(new[] { sub.Name, sub.LastWriteTime.ToString("g"), "File folder", "" }));
            }
            foreach (FileInfo file in folder.GetFiles())
            {
                list.Items.Add(new ListViewItem(new[] { file.Name, file.LastWriteTime.ToString("g"),
                    file.Extension.TrimStart('.').ToUpperInvariant() + " File", Math.Ceiling(file.Length / 1024.0) + " KB" }));
            }
            window.Controls.Add(list);
            Application.Run(window);
            return 0;
        }
    }
}
