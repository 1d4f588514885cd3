/*
 * Shows a VDCStyleClassFolder as a node of the document explorer. Its children come from the
 * related library's templates, one BCSceneNodeTemplate for each, and that library's owner serves
 * as the node's parent.
 */
using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// The folder of a library's style classes in the document explorer, under the document's node: one child a style
    /// class.
    /// </summary>
    [BusinessClass("ELDENIA.Arena.Logic.VDCStyleClassFolder")]
    public class BCStyleClassFolder : BCExplorerBase
    {
        /// <summary>
        /// Wraps the folder in a DataMemberInfo and chains to the other constructor, so both paths
        /// reach base(data.Data).
        /// </summary>
        public BCStyleClassFolder(VDCStyleClassFolder obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCStyleClassFolder(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new VDCStyleClassFolder Data
        {
            // The cast throws InvalidCastException if the underlying data is not a
            // VDCStyleClassFolder.
            get { return (VDCStyleClassFolder)UnderlyingData; }
        }

        public override BCExplorerBase[] GetChildren()
        {
            List<BCExplorerBase> children = new List<BCExplorerBase>();
            foreach (SceneNodeTemplate template in Data.RelatedDataObject.Templates)
                children.Add(new BCSceneNodeTemplate(template));
            // Returns null rather than an empty array. For example, zero templates give null and
            // three give a three-element array.
            return children.Count > 0 ? children.ToArray() : null;
        }

        public override IMember ParentData
        {
            // Uses an as-cast, so the parent is null whenever the library's owner is not an
            // IMember.
            get { return Data.RelatedDataObject.Owner as IMember; }
        }

        public override string ExplorerID
        {
            get { return "DocumentExplorerToolWindow"; }
        }

        public override string IconKey
        {
            get { return "Folder"; }
        }
    }
}
