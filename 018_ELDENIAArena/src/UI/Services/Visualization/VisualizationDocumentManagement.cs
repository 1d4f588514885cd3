/*
 * Handles the File menu for visualization documents. New builds a document from a named template
 * and opens it with no file path, and Open loads a chosen .vis file and opens it with its path.
 * Save writes the root to its path, asking for one when there is none, then reloads the port on
 * that path. Every open and reload uses the same package ID and the Project category.
 */
using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;

namespace ELDENIA.Arena.UI.Services.Visualization
{
    /// <summary>
    /// The document management of visualization documents: File/New from the templates "3D", "Dashboard"
    /// and "3D and Dashboard" (BCVisualization2.CreateDocument), File/Open, Save and Close.
    /// </summary>
    [DocumentExtension("vis", DocumentExtensionCategory.Project, null, "Visualization")]
    public class VisualizationDocumentManagement : DocumentManagementBase
    {
        /// <summary>
        /// Matches the package name given in the assembly's PackageMembership attribute.
        /// </summary>
        private const string PackageID = "Application";
        /// <summary>
        /// Shared by the open and save dialogs, so both show only .vis files.
        /// </summary>
        private const string Filter = "Visualization (*.vis)|*.vis";

        [MenuItemDocumentManagementMethod("File/New/3D", "&3D", 100, null, "Creates a visualization with a 3D scene", Shortcut.CtrlN)]
        public void New3DHandler(object sender, EventArgs e)
        {
            New("3D");
        }

        [MenuItemDocumentManagementMethod("File/New/Dashboard", "&Dashboard", 200, null, "Creates a visualization with a dashboard", Shortcut.None)]
        public void NewDashboardHandler(object sender, EventArgs e)
        {
            New("Dashboard");
        }

        [MenuItemDocumentManagementMethod("File/New/3DAndDashboard", "3D &and Dashboard", 300, null, "Creates a visualization with a 3D scene and a dashboard", Shortcut.None)]
        public void New3DAndDashboardHandler(object sender, EventArgs e)
        {
            New("3D and Dashboard");
        }

        private void New(string template)
        {
            // The null path marks the document as never saved, which makes the first Save ask for
            // a file.
            OpenDocument(BCVisualization2.CreateDocument(template), null, PackageID, DocumentExtensionCategory.Project);
        }

        [MenuItemDocumentManagementMethod("File/Open", "&Open...", 1000, null, "Opens a visualization", Shortcut.CtrlO)]
        public void OpenHandler(object sender, EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = Filter;
                // On Cancel nothing is loaded and the current document stays open.
                if (dlg.ShowDialog() == DialogResult.OK)
                    OpenDocument(BCVisualization2.LoadDocument(dlg.FileName, true), dlg.FileName, PackageID, DocumentExtensionCategory.Project);
            }
        }

        /// <summary>
        /// Saves the document to its file, or to a file chosen for a new document.
        /// </summary>
        [MenuItemDocumentManagementMethod("File/Save", "&Save", 2000, null, "Saves the visualization", Shortcut.CtrlS)]
        public void SaveHandler(object sender, EventArgs e)
        {
            DataAccessPort port = CDataAccessServiceProvider.Instance.DocumentPort;
            // Returns without doing anything when no document is loaded.
            if (!port.IsLoaded)
                return;
            // After the write, the port is loaded again with the same root and this path, so later
            // saves go straight to the file.
            string path = port.DocumentFullName;
            // A document made by New has no file name yet. Cancelling the save dialog returns
            // before anything is written.
            if (path == null)
                using (SaveFileDialog dlg = new SaveFileDialog())
                {
                    dlg.Filter = Filter;
                    if (dlg.ShowDialog() != DialogResult.OK)
                        return;
                    path = dlg.FileName;
                }
            ((BCVisualization)port.DocumentRoot).Data.Save(path);
            // The document is the saved file now, unchanged.
            port.Load(port.DocumentRoot, path, PackageID, DocumentExtensionCategory.Project, EditMode.ReadWrite, this);
        }

        [MenuItemDocumentManagementMethod("File/Close", "&Close", 3000, null, "Closes the visualization", Shortcut.None)]
        public void CloseHandler(object sender, EventArgs e)
        {
            // The base class does the closing.
            CloseDocument();
        }
    }
}
