using System;
using System.IO;
using System.Security.Cryptography;

namespace ELDENIA.ADK.UI
{
  public class RegistryStream : IDisposable
  {
    private Stream m_dataLayer;

    static byte[] eKey = { 0x01, 0x02, 0x03, 0x04, 0x05, 0x06, 0x07, 0x08 };
    static byte[] eVec = { 0x08, 0x07, 0x06, 0x05, 0x04, 0x03, 0x02, 0x01 };

    /// <summary>
    /// Creates an empty stream object.
    /// </summary>
    public RegistryStream()
    {
    }
    /// <summary>
    /// Releases resources associated with the registry stream instance.
    /// </summary>
    ~RegistryStream()
    {
      Dispose(false);
    }
    /// <summary>
    /// Releases all resources associated with the registry stream instance.
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Releases resources associated with the registry stream instance.
    /// </summary>
    /// <param name="disposing">"true" when being called from IDisposable.Dispose; "false" otherwise.</param>
    protected virtual void Dispose(bool disposing)
    {
      if (disposing)
        CloseDataLayer();
    }
    /// <summary>
    /// Utility to release resources associated with the stream.
    /// </summary>
    protected void CloseDataLayer()
    {
      if (m_dataLayer != null)
      {
        m_dataLayer.Close();
        m_dataLayer = null;
      }
    }

    /// <summary>
    /// The currently loaded data layer.
    /// </summary>
    public System.IO.Stream DataLayer
    {
      get
      {
        return m_dataLayer;
      }
      set
      {
        m_dataLayer = value;
      }
    }

    /// <summary>
    /// Utility to build the registry file name based on the requested storage format.
    /// </summary>
    /// <param name="file">Fully qualified name of the desired registry file.</param>
    /// <param name="format">The desired storage format.</param>
    /// <returns>The file name with the extension that belongs to the storage format.</returns>
    protected string GetDataLayerName(string file, RegistryFormat format)
    {
      string path = Path.Combine(Path.GetDirectoryName(file), Path.GetFileNameWithoutExtension(file));
      if (format == RegistryFormat.Encrypted)
        return path + ".erc";
      else
        return path + ".xml";
    }

    /// <summary>
    /// Load the contents of a registry file
    /// </summary>
    /// <param name="fileName">The file name of the registry file.</param>
    /// <param name="format">The current storage format of the registry file.</param>
    public virtual void LoadDataLayer(string fileName, RegistryFormat format)
    {
      CloseDataLayer();

      fileName = GetDataLayerName(fileName, format);
      switch (format)
      {
        case RegistryFormat.XML:
          m_dataLayer = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
          break;
        case RegistryFormat.Encrypted:
          FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);
          try
          {
            DES des = new DESCryptoServiceProvider();
            CryptoStream cs = new CryptoStream(fs, des.CreateDecryptor(eKey, eVec), CryptoStreamMode.Read);
            m_dataLayer = new MemoryStream();
            cs.CopyTo(m_dataLayer);
            m_dataLayer.Position = 0;
            cs.Close();
          }
          finally
          {
            fs.Close();
          }
          break;
      }
    }
    /// <summary>
    /// Writes the contents of the current data layer to a registry file.
    /// </summary>
    /// <param name="fileName">The name of the registry file.</param>
    /// <param name="format">The desired storage format of the registry file.</param>
    public virtual void SaveDataLayer(string fileName, RegistryFormat format)
    {
      Stream dataLayer = m_dataLayer;

      fileName = GetDataLayerName(fileName, format);
      switch (format)
      {
        case RegistryFormat.XML:
          FileStream fs = new FileStream(fileName, FileMode.Create);
          dataLayer.Position = 0;
          dataLayer.CopyTo(fs);
          fs.Close();
          break;
        case RegistryFormat.Encrypted:
          fs = new FileStream(fileName, FileMode.Create);
          DES des = new DESCryptoServiceProvider();
          CryptoStream cs = new CryptoStream(fs, des.CreateEncryptor(eKey, eVec), CryptoStreamMode.Write);
          dataLayer.Position = 0;
          dataLayer.CopyTo(cs);
          cs.Close();
          fs.Close();
          break;
      }
    }
  }
}
