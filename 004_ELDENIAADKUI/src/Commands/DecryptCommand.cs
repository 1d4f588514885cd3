/*
 * Handles the "decrypt" command. If the registry file is in encrypted format, it loads that file
 * through a RegistryStream data layer and copies the whole text into "Decrypted.Registry.xml" next
 * to it. On every path it then throws StopManagerExecutionException to stop the manager.
 */
using System;
using System.IO;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Commands
{
    /// <summary>
    /// Decrypts the encrypted registry file
    /// </summary>
    public class DecryptCommand : CommandAction
    {
        #region Constructors


        /// <summary>
        /// Initializes a new instance of the <see cref="DecryptCommand"/> class.
        /// </summary>
        /// <param name="args">The args.</param>
        public DecryptCommand(String[] args)
            : base(args)
        { }

        #endregion Constructors

        #region CommandAction Members


        public override bool IsPublicCommand
        {
            get
            {
                // Always false, and CommandDescription returns null, so this command has no
                // description text.
                return false;
            }
        }

        public override string CommandName
        {
            get { return "decrypt"; }
        }

        public override string CommandDescription
        {
            get { return null; }
        }

        public override void Execute()
        {
            // Files in any other format produce no output, but execution still reaches the stop
            // exception below.
            if (RegistryFile.Format == RegistryFormat.Encrypted)
            {
                using (RegistryStream encryptedRegistryStream = new RegistryStream())
                {
                    encryptedRegistryStream.LoadDataLayer(RegistryFile.Path, RegistryFormat.Encrypted);

                    StreamReader decryptedStreamReader = new StreamReader(encryptedRegistryStream.DataLayer);
                    // The output always goes to the registry file's own directory under a fixed
                    // name. For example, "dir\Registry.xml" gives "dir\Decrypted.Registry.xml",
                    // and StreamWriter(string) overwrites any existing file there.
                    StreamWriter decryptedStreamWriter = new StreamWriter(Path.Combine(Path.GetDirectoryName(RegistryFile.Path), "Decrypted.Registry.xml"));

                    decryptedStreamWriter.Write(decryptedStreamReader.ReadToEnd());
                    decryptedStreamWriter.Close();

                    decryptedStreamReader.Close();
                }
            }

            // This is thrown after a successful copy as well as when nothing was written.
            throw (new StopManagerExecutionException());
        }

        #endregion CommandAction Members
    }
}
