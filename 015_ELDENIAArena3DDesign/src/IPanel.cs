namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Panel Interface
  /// </summary>
  public interface IPanel
  {
    /// <summary>
    /// The Panels component
    /// </summary>
    IComponent Component { get; }

    /// <summary>
    /// Panel ID
    /// </summary>
    string ID { get; }

    /// <summary>
    /// Sets the Panels component to a Container
    /// </summary>
    /// <returns>the newly created Container</returns>
    IContainer SetComponentContainer();

    /// <summary>
    /// Sets the Panels component to a Control
    /// </summary>
    /// <returns>the newly created Control</returns>
    IControl SetComponentControl();
  }
}
