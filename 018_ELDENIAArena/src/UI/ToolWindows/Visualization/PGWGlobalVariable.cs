/*
 * Exposes a scene's global variable to a property grid: reads go straight to the underlying design
 * object, and edits go through the action history. An edit to the expression is stored as a
 * do/undo pair of lambdas. Each lambda finds its wrapper again from a path built from the
 * variable's index in the owning scene's list. Unique names come from adding a growing number to a
 * base name until the scene accepts one.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml.Serialization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Collections;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.ToolWindows.WindowUIHelpers;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWGlobalVariable")]
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.GlobalVariable")]
    public class PGWGlobalVariable : PGWAnimatedObject
    {
        #region Construction

        public PGWGlobalVariable(BCGlobalVariable bcObj, bool readOnly) :
            base(bcObj, readOnly) { }

        #endregion

        #region Basic Properties

        public const string PROPERTY_EXPRESSION = "Expression";

        [Browsable(false)]
        public override string HelpTopic
        {
            get { return "Global_Variable.htm"; }
        }

        [Browsable(false)]
        public new ELDENIA.Arena3D.Design.GlobalVariable Data
        {
            // Casts the base object's underlying data, so it throws InvalidCastException if that
            // data is not a GlobalVariable.
            get { return (ELDENIA.Arena3D.Design.GlobalVariable)m_BCBaseObject.UnderlyingData; }
        }


        #endregion

        #region History Helper

        /// <summary>
        /// Searches the owning scene's GlobalVariables for a matching ID and builds the path from
        /// that index; it returns null if the variable is not in the list.
        /// </summary>
        public override ActionHistoryPath GetRootPath() {
            ELDENIA.Arena3D.Design.Scene scene = (ELDENIA.Arena3D.Design.Scene)Data.Owner;
            for (int i = 0; i < scene.GlobalVariables.Count; i++)
            {
                var globalVariable = scene.GlobalVariables[i];
                if (Data.ID == globalVariable.ID)
                {
                    return PGWGlobalVariable.GetRootPath(i);
                }
            }
            return null;
        }

        /// <summary>
        /// Builds a two-node path: "GlobalVariable" followed by the index as text, so index 3 gives
        /// GlobalVariable then "3".
        /// </summary>
        public static ActionHistoryPath GetRootPath(int collectionIndex)
        {
            ActionHistoryPath root = new ActionHistoryPath("GlobalVariable");
            root.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
            return root;
        }
        #endregion

        #region Support

        protected override string GetUniqueName(string baseName, int index)
        {
            ELDENIA.Arena3D.Design.Scene scene = (ELDENIA.Arena3D.Design.Scene)Data.Owner;
            return GetUniqueName(scene, Data, baseName, index);
        }

        private static string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, ELDENIA.Arena3D.Design.GlobalVariable globalVar, string baseName, int index)
        {
            // Index 0 gives the bare base name; base "Var" with index 2 gives "Var 2".
            string name = index > 0 ? String.Format("{0} {1}", baseName, index) : baseName;
            // If the scene rejects the name, this retries with the next index; with "Var" taken
            // and "Var 1" free, the result is "Var 1".
            if (!scene.IsGlobalVariableNameUnique(globalVar, name))
            {
                ++index;
                return GetUniqueName(scene, globalVar, baseName, index);
            }
            return name;
        }

        public static string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, string baseName, int index)
        {
            // For callers with no variable instance; it passes null as the variable to the scene's
            // uniqueness check.
            return GetUniqueName(scene, null, baseName, index);
        }

        #endregion


        #region Expression

        [Editor(typeof(ELDENIA.Arena.UI.Visualization.ExpressionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [Category("Basic")]
        public string Expression
        {
            get { return Data.Expression; }
            set
            {
                // Both the old value and the path are captured now. The lambdas then look up the
                // current wrapper through GetContextByRootPath rather than using this instance.
                string oldVal = Data.Expression;
                ActionHistoryPath path = this.GetRootPath();
                this.History.DoAction(
                    s => {
                        PGWGlobalVariable pgwVar = (PGWGlobalVariable)(GetContextByRootPath(path));
                        // If no wrapper is found at the path, the action returns false and nothing
                        // is changed.
                        if (pgwVar != null)
                        {
                            ELDENIA.Arena3D.Design.GlobalVariable var = pgwVar.Data;
                            var.Expression = value;
                            // Raised after the data is written, so listeners read the new
                            // expression.
                            pgwVar.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_EXPRESSION));
                            return true;
                        }
                        return false;
                    },
                    s =>
                    {
                        // Undo mirrors the do step but writes back the captured old value.
                        PGWGlobalVariable pgwVar = (PGWGlobalVariable)(GetContextByRootPath(path));
                        if (pgwVar != null)
                        {
                            ELDENIA.Arena3D.Design.GlobalVariable var = pgwVar.Data;
                            var.Expression = oldVal;
                            pgwVar.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_EXPRESSION));
                            return true;
                        }
                        return false;
                    }
                );
            }
        }

        #endregion


    }
}
