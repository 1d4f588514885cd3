using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The graphics service: loads the icons that the packages' icon libraries declare with
	/// [assembly: IconResource(resourceName, key)] into the shared image lists (16x16, and 24x16
	/// and 32x16 with the icon on the left) and gives their indexes by key.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
	public class GraphicsServiceProvider : IDisposable
	{
		/// <summary>
		/// Suffix of the key of an icon's black-and-white variant.
		/// </summary>
		public const string BW_SUFFIX = "_BW";

		private static GraphicsServiceProvider m_instance;

		private ImageList m_imageList = NewImageList(16);
		private ImageList m_imageList24x16 = NewImageList(24);
		private ImageList m_imageList32x16 = NewImageList(32);

		public GraphicsServiceProvider()
		{
			m_instance = this;
			if (CServiceManager.IsInitialized && CServiceManager.Instance.ServiceWrappers.Contains("CRegistryServiceProvider"))
			{
				CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
				foreach (CRegistryNode node in rsp.SelectNodes("//applicationPackages/package/resources/iconLibrary"))
				{
					try
					{
						LoadIconLibrary(ReflectionHelper.ProbeAssembly(node.Attributes["assembly"]));
					}
					catch (Exception ex)
					{
						CReports.ReportError(ex);
					}
				}
			}
		}

		public static GraphicsServiceProvider Instance
		{
			get { return m_instance; }
		}

		private static ImageList NewImageList(int width)
		{
			ImageList list = new ImageList();
			list.ColorDepth = ColorDepth.Depth32Bit;
			list.ImageSize = new Size(width, 16);
			return list;
		}

		/// <summary>
		/// Adds the 16x16 icons that assembly declares with [IconResource].
		/// </summary>
		public void LoadIconLibrary(Assembly assembly)
		{
			foreach (IconResourceAttribute attr in assembly.GetCustomAttributes(typeof(IconResourceAttribute), false))
			{
				if (attr.Type != IconType.Icon16 || m_imageList.Images.ContainsKey(attr.ID))
					continue;
				Icon icon = ResourceHelper.LoadIcon(assembly, attr.ResourceID, new Size(16, 16));
				AddImage(attr.ID, icon.ToBitmap());
			}
		}

		/// <summary>
		/// Adds an image under key to all three lists.
		/// </summary>
		public void AddImage(string key, Image image)
		{
			m_imageList.Images.Add(key, image);
			m_imageList24x16.Images.Add(key, Widen(image, 24));
			m_imageList32x16.Images.Add(key, Widen(image, 32));
		}

		private static Image Widen(Image image, int width)
		{
			Bitmap bmp = new Bitmap(width, 16);
			using (Graphics g = Graphics.FromImage(bmp))
				g.DrawImage(image, 0, 0, 16, 16);
			return bmp;
		}

		public ImageList ImageList
		{
			get { return m_imageList; }
		}

		public ImageList ImageList24x16
		{
			get { return m_imageList24x16; }
		}

		public ImageList ImageList32x16
		{
			get { return m_imageList32x16; }
		}

		/// <summary>
		/// Index of the icon of that key in the image lists; -1 when there is none.
		/// </summary>
		public int GetPictureIndex(string key)
		{
			return key == null ? -1 : m_imageList.Images.IndexOfKey(key);
		}

		/// <summary>
		/// The black-and-white variant of an icon (key and index), or the icon itself when it has
		/// no such variant.
		/// </summary>
		public KeyValuePair<string, int> GetBWPictureItem(string key)
		{
			int index = GetPictureIndex(key + BW_SUFFIX);
			if (index >= 0)
				return new KeyValuePair<string, int>(key + BW_SUFFIX, index);
			return new KeyValuePair<string, int>(key, GetPictureIndex(key));
		}

		/// <summary>
		/// The icon of key with the overlay icon drawn over it (added under "key+overlay" the first
		/// time); the icon itself when the overlay is unknown.
		/// </summary>
		public KeyValuePair<string, int> GetOverlayedPictureItem(string overlayKey, string key)
		{
			string combinedKey = key + "+" + overlayKey;
			int index = GetPictureIndex(combinedKey);
			if (index < 0)
			{
				int baseIndex = GetPictureIndex(key);
				int overlayIndex = GetPictureIndex(overlayKey);
				if (baseIndex < 0 || overlayIndex < 0)
					return new KeyValuePair<string, int>(key, baseIndex);
				Bitmap bmp = new Bitmap(m_imageList.Images[baseIndex]);
				using (Graphics g = Graphics.FromImage(bmp))
					g.DrawImage(m_imageList.Images[overlayIndex], 0, 0, 16, 16);
				AddImage(combinedKey, bmp);
				index = GetPictureIndex(combinedKey);
			}
			return new KeyValuePair<string, int>(combinedKey, index);
		}

		public void Dispose()
		{
			m_imageList.Dispose();
			m_imageList24x16.Dispose();
			m_imageList32x16.Dispose();
			if (m_instance == this)
				m_instance = null;
		}
	}
}
