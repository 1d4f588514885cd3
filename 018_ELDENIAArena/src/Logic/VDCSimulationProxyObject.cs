using System;


namespace ELDENIA.Arena.Logic
{
   /// <summary>
   /// Tree node with no underlying data object (base(null)). Its identity comes from type and name
   /// alone.
   /// </summary>
   public class VDCSimulationProxyObject : ADK.UI.VirtualDataClasses.VirtualDataClass
   {
      private string m_name;
      private VDCSimulationObjectType m_type;

      #region Constructors

      public VDCSimulationProxyObject(VDCSimulationObjectType type, string name)
         : base(null)
      {
         m_name = name;
         m_type = type;
         // Both IDs are "{type}_{name}", so two proxies with the same type and name get equal IDs.
         m_RelatedDataObjectID = m_ID = string.Format("{0}_{1}", m_type, m_name);
         m_IsValid = true;
      }
      protected override void InitVirtualDataClassID()
      {
         //Placeholder; base class requires it and will use the underlying object for it
         // hence we can not use it here
      }

      #endregion

      #region Public Properties

      /// <summary>
      /// Gets the Name property value.
      /// </summary>
      public override string Name
      {
         get { return m_name; }
      }

      /// <summary>
      /// Gets the Type property value.
      /// </summary>
      public VDCSimulationObjectType Type
      {
         get { return m_type; }
      }

      #endregion

   }
}
