namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// A dashboard panel's component: a container or a control.
  /// </summary>
  public interface IComponent
  {
  }
}
