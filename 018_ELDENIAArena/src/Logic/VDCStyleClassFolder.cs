/*
 * Represents a library's style-class folder as a virtual data node whose ID is the library ID plus
 * "_FOLDER_STYLE_CLASSES" and whose display name is fixed.
 */
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
   public class VDCStyleClassFolder : ADK.UI.VirtualDataClasses.VirtualDataClass
   {
      public VDCStyleClassFolder(Library lib)
         : base(lib)
      {
         m_ID = string.Format("{0}_FOLDER_STYLE_CLASSES", lib.ID);
         m_IsValid = true;
      }

      public override string Name
      {
         get { return "Style Classes"; }
      }

      public Library RelatedDataObject
      {
         get { return base.RelatedDataObject as Library; }
      }
   }
}
