/*
 * State class, marked with the State attribute, that hands its business object to
 * StateBusinessClass and adds no members of its own.
 */
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.CrossReferenceServices;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.States
{
    [State]
    public class CrossRefs_CurrentObject : ADK.UI.StateBusinessClass
    {
        public CrossRefs_CurrentObject(ADK.UI.BusinessClasses.BCBase value) :
            base(value)
        {
        }
    }
}
