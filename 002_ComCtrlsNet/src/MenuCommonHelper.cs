/*
 * LoadBitmapStrip reads an embedded bitmap resource from the assembly that defines a given type.
 * It can make the colour at one pixel transparent, then cuts the bitmap into an image list.
 * IsOSWindowsXP checks the running OS version.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.Drawing;

namespace ComCtrlsNet
{
  public class MenuCommonHelper
  {
    public MenuCommonHelper()
    {
    }

    /// <summary>
    /// imageName must be the full manifest resource name. AddStrip cuts the bitmap into
    /// ImageSize-wide images, so its width must be a multiple of that width.
    /// </summary>
    public static ImageList LoadBitmapStrip(Type assemblyType, string imageName, Size imageSize, bool makeTransparent, Point transparentPixel)
    {
      ImageList imageList = new ImageList();
      imageList.ImageSize = imageSize;

      Assembly l_Assembly = Assembly.GetAssembly(assemblyType);
      Stream l_Stream = l_Assembly.GetManifestResourceStream(imageName);
      Bitmap l_bitmap = new Bitmap(l_Stream);
      if (makeTransparent)
      {
        Color transparentColor = l_bitmap.GetPixel(
          transparentPixel.X, transparentPixel.Y);
        l_bitmap.MakeTransparent(transparentColor);
      }

      // add to the image list
      imageList.Images.AddStrip(l_bitmap);
      return imageList;
    }

    public static bool IsOSWindowsXP()
    {
      // Windows XP reports as Win32NT version 5.1.
      if (Environment.OSVersion.Platform == PlatformID.Win32NT &&
        Environment.OSVersion.Version.Major == 5 && Environment.OSVersion.Version.Minor == 1)
      {
        return true;
      }

      return false;
    }
  }
}
