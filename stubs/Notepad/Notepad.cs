// Stand-in for Windows' Notepad.exe, which the activation manager (010 Presenter) starts with a text file's path
// (the licence server log, a licence file). It shows the file's text in a window. As Notepad, it takes the whole
// command line as the file name, so an unquoted path with spaces still names one file.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Notepad
{
    public static class Notepad
    {
        [STAThread]
        public static int Main(string[] args)
        {
            string file = string.Join(" ", args);
            if (!File.Exists(file))
            {
                MessageBox.Show(string.Format("Cannot find the {0} file.", file), "Notepad", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return 1;
            }
            Form window = new Form();
            window.Text = Path.GetFileName(file) + " - Notepad";
            window.Size = new Size(640, 480);
            TextBox text = new TextBox();
            text.Multiline = true;
            text.ReadOnly = true;
            text.ScrollBars = ScrollBars.Both;
            text.WordWrap = false;
            text.Dock = DockStyle.Fill;
            text.Font = new Font(FontFamily.GenericMonospace, 9);
            text.Text = File.ReadAllText(file).Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
            window.Controls.Add(text);
            Application.Run(window);
            return 0;
        }
    }
}
