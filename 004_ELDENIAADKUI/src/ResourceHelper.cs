/*
 * Loads images embedded as manifest resources in an assembly and locates its .resources file.
 * Icons come straight from the resource stream and can be resized. Bitmaps and bitmap strips can
 * have one colour, taken from a chosen pixel, made transparent, and strips are cut into an
 * ImageList. The public overloads only choose whether transparency applies and forward to the
 * protected workers. SearchAssemblyResourceFile filters the manifest names and returns the base
 * name of the shortest match.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Collections;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
    public class ResourceHelper
    {
        public static Icon LoadIcon( Assembly assembly, string iconName )
        {
            Stream iconImageStream = assembly.GetManifestResourceStream( iconName );
            return new Icon( iconImageStream );
        }

        public static Icon LoadIcon( Assembly assembly, string iconName, Size iconSize )
        {
            Icon tempIconImage = LoadIcon( assembly, iconName );
            // The Icon(Icon, Size) constructor picks the image in the icon closest to the
            // requested size.
            return new Icon( tempIconImage, iconSize );
        }


		public static Bitmap LoadBitmap( Assembly assembly, string imageName ) 
        {
            // With transparency off, the (0,0) point is ignored.
            return LoadBitmap( assembly, imageName, false, new Point(0,0) );
        }

        public static Bitmap LoadBitmap( Assembly assembly, string imageName, Point transparentPixel ) 
        {
            return LoadBitmap( assembly, imageName, true, transparentPixel );
        }

		public static ImageList LoadBitmapStrip( Assembly assembly, string imageName, Size imageSize ) 
        {
			return LoadBitmapStrip( assembly, imageName, imageSize, false, new Point(0,0) );
        }

		public static ImageList LoadBitmapStrip( Assembly assembly, string imageName, Size imageSize, Point transparentPixel ) 
        {
			return LoadBitmapStrip( assembly, imageName, imageSize, true, transparentPixel );
        }

		protected static Bitmap LoadBitmap( Assembly assembly, string imageName, bool makeTransparent, Point transparentPixel ) 
        {            
            Stream tempImageStream = assembly.GetManifestResourceStream( imageName );
            // A missing resource throws here with the name and assembly location, instead of
            // failing inside the Bitmap constructor.
            if( tempImageStream == null )
                throw new Exception( "Image resource \"" + imageName + "\" not found in assembly \"" + assembly.Location + "\"." );

            Bitmap tempImage = new Bitmap( tempImageStream );				
            
            if ( makeTransparent ) 
            {
                // Every pixel of the sampled colour becomes transparent, not just the one sampled.
                // A point outside the image makes GetPixel throw.
                Color tempTransparentColor = tempImage.GetPixel( transparentPixel.X, transparentPixel.Y );
                tempImage.MakeTransparent( tempTransparentColor );
            }
            
            return tempImage;
        }

		protected static ImageList LoadBitmapStrip( Assembly assembly, string imageName, Size imageSize, bool makeTransparent, Point transparentPixel ) 
        {
			ImageList tempImageList = new ImageList();
			// ImageSize must be set before AddStrip, which cuts the bitmap into tiles of this
			// size; a 64x16 strip with 16x16 tiles gives four images.
			tempImageList.ImageSize = imageSize;

			Stream tempImageStream = assembly.GetManifestResourceStream( imageName );
			if( tempImageStream == null )
				throw new Exception( "Image resource \"" + imageName + "\" not found in assembly \"" + assembly.Location + "\"." );

            Bitmap tempImage = new Bitmap( tempImageStream );				
            
            if ( makeTransparent ) 
            {
                Color tempTransparentColor = tempImage.GetPixel( transparentPixel.X, transparentPixel.Y );
                tempImage.MakeTransparent( tempTransparentColor );
            }

			tempImageList.Images.AddStrip( tempImage );

			return tempImageList;
        }

        //This method returns the base name of the resource file contained in the assembly passed as parameter
        //whose name ends with the simple name of the assembly and the .resources suffix.
        public static string SearchAssemblyResourceFile( Assembly assembly )
        {
			// GetName().Name is the simple assembly name, without version or culture.
			AssemblyName assemblyname = assembly.GetName();
			string retval = SearchAssemblyResourceFile(assembly, assemblyname.Name);

            return retval;
        }

        public static string SearchAssemblyResourceFile( Assembly assembly, string partialResourceName )
        {
            string resOut        = null;            
            string fileNameToken = partialResourceName + ".resources";
            ArrayList foundResources = new ArrayList();

            foundResources.AddRange( assembly.GetManifestResourceNames() );

            //Removes all the .resource files not matching the pattern
            for( int i = foundResources.Count - 1; i >= 0; i-- )
            {
                // Walking backwards keeps each removal from shifting entries that are still to be
                // checked.
                string res = (string) foundResources[i];
                // EndsWith has no dot boundary, so the partial name "Lib" also keeps
                // "X.MyLib.resources".
                if( ! res.EndsWith( fileNameToken ) )
                    foundResources.Remove( res );
            }

            //Returns the basename of the smaller found resource file name
            if( foundResources.Count > 0 )
            {
                if( foundResources.Count > 1 ) //Searches for the smaller file name
                {
                    int selected = 0;
                    // 5000 only seeds the minimum, and the strict < keeps the first name when
                    // segment counts tie.
                    int min = 5000;
                    int temp;

                    foreach( string resource in foundResources)
                    {
                        // Counts dot-separated segments: "A.resources" has 2 and
                        // "A.Sub.A.resources" has 4, so the first is chosen.
                        temp = resource.Split(new char[]{'.'}).Length;
                        if( temp < min )
                        {
                            selected = foundResources.IndexOf( resource );
                            min = temp;
                        }

                    }

                    resOut = CutResourceName( (string) foundResources[selected] );
                }
                else
                    resOut = CutResourceName( (string) foundResources[0] );
            }

            // The result is null when no manifest name matches.
            return resOut;
        }

        protected static string CutResourceName( string resourceName )
        {
            // Cuts at the first ".resources", so "X.Strings.resources" becomes "X.Strings".
            return resourceName.Substring( 0, resourceName.IndexOf( ".resources" ) );
        }
    }
}
