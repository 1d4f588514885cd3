namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Property codes of the changes an animation reports through ObjectChanged.
    /// </summary>
    public class AnimationObjectChangedArgs
    {
        public enum ObjectChangedFlags
        {
            StatusChanged = AnimationPropertyEx.State
        }
    }
}
