using System;
using System.Collections.Generic;
using System.Security;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// An object of the simulation model that no scene object shows yet, listed in the scene's
    /// explorer folder of its kind. Dragged into the scene, it carries "&lt;simObject&gt;" XML with
    /// its name and type, from which the scene window creates the animation object bound to it.
    /// </summary>
    [BusinessClass("ELDENIA.Arena.Logic.VDCSimulationProxyObject")]
    public class BCSimulationProxyObject : BCExplorerBase, IDataSourceItem
    {
        public BCSimulationProxyObject(VDCSimulationProxyObject obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCSimulationProxyObject(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new VDCSimulationProxyObject Data
        {
            get { return (VDCSimulationProxyObject)UnderlyingData; }
        }

        /// <summary>
        /// One proxy a name; null when there are no names.
        /// </summary>
        public static BCSimulationProxyObject[] CreateObjectsFromNames(VDCSimulationObjectType type, List<string> names)
        {
            if (names == null || names.Count == 0)
                return null;
            BCSimulationProxyObject[] proxies = new BCSimulationProxyObject[names.Count];
            for (int i = 0; i < names.Count; i++)
                proxies[i] = new BCSimulationProxyObject(new VDCSimulationProxyObject(type, names[i]));
            return proxies;
        }

        public override string IconKey
        {
            get { return Data.Type.ToString().ToLowerInvariant(); }
        }

        public override string PrefixIconKey
        {
            get { return BCSceneObjectBase.PREFIX_ICON_UNBOUND; }
        }

        public override string PrefixIconToolTip
        {
            get { return "No scene object shows this simulation object yet. Drag it into the scene to create one."; }
        }

        public override string ExplorerID
        {
            get { return "EditorExplorerToolWindow"; }
        }

        #region IDataSourceItem

        public DataItem CreateDataItem()
        {
            string xml = string.Format("<simObject><name>{0}</name><type>{1}</type></simObject>",
                SecurityElement.Escape(Data.Name), Data.Type);
            return new DataItem(null, null, xml, DataItemType.XML, Data.ID, typeof(VDCSimulationProxyObject).FullName, DragDropEffects.Copy);
        }

        public DragDropEffects GetSourceEffects()
        {
            return DragDropEffects.Copy;
        }

        #endregion
    }
}
