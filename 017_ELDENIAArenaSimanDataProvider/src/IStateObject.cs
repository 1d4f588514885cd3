/*
 * Plain managed contract with a number setter and an animation-object change handler.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public interface IStateObject
    {
        void SetNumber(int number);
        void InvokeAnimationObjectChanged(object sender, ObjectChangeEventArgs args);
    }
}
