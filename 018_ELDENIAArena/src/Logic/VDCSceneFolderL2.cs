/*
 * Represents one typed folder under a scene in a virtual data tree. The constructor ties the
 * folder to its scene, builds its ID from the scene ID and the folder type, and marks it valid.
 * Name turns the type into a fixed display label the first time it is read and keeps that label
 * for later reads.
 */
using System;
using ELDENIA.ADK.UI.VirtualDataClasses;

namespace ELDENIA.Arena.Logic
{
    // VDCSceneFolderL2Type: declared once, in Constants.cs.

    public class VDCSceneFolderL2 : VirtualDataClass
    {
        #region class attribute(s)

        /// <summary>
        /// Chosen at construction and never reassigned, so the ID and the cached Name both stay
        /// consistent with it.
        /// </summary>
        private VDCSceneFolderL2Type m_Type;
        private string m_Name;

        #endregion
        #region constructor(s)

        public VDCSceneFolderL2(ELDENIA.Arena3D.Design.Scene ssm, VDCSceneFolderL2Type type):base(ssm)
        {
            m_Type = type;
            
            // create an ID from the type and the ID of the scene
            m_ID = string.Format("{0}_{1}", ssm.ID, type.ToString());
			// Set unconditionally once the ID is built; the constructor has no path that leaves
			// the folder invalid.
			m_IsValid = true;
        }

        #endregion

        /*Override name accessor to provide custom names of the VDC.*/
        #region Name Accessor

        private string GetFolderNameFromType()
        {
            // Each listed type maps to a fixed label, for example Globals gives "Global Variables"
            // and Path gives "Paths".
            switch (this.m_Type)
            {
                case VDCSceneFolderL2Type.Entities:
					return "Entity Pictures";
				case VDCSceneFolderL2Type.Globals:
					return "Global Variables";
                case VDCSceneFolderL2Type.Queues:
                    return "Queues";
                case VDCSceneFolderL2Type.Resources:
                    return "Resources";
                case VDCSceneFolderL2Type.Path:
                    return "Paths";
                case VDCSceneFolderL2Type.Stations:
                    return "Stations";
                case VDCSceneFolderL2Type.Storages:
                    return "Storages";
            }

            // Reached for any type value without a case above, so such folders are labelled
            // "error".
            return "error";
        } 
        public override string Name
        {
            get
            {
                // The label is computed once; because m_Type is never changed afterwards, the
                // cached value cannot go stale.
                if (m_Name == null)
                {
                    m_Name = GetFolderNameFromType();
                }
                return m_Name;
            }
        }


        #endregion

        #region Accessors

        /*Access the current type of this VDC.*/
        public VDCSceneFolderL2Type Type
        {
            get
            {
                return m_Type;
            }
        }

        public ELDENIA.Arena3D.Design.Scene RelatedDataObject
        {
            get
            {
                // The "as" cast gives null when the base related object is not a Scene, instead of
                // throwing.
                return base.RelatedDataObject as ELDENIA.Arena3D.Design.Scene;
            }
        }
        #endregion
    }
}
