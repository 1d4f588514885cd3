namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// A connector held by a Distance (from one station to another).
	/// </summary>
	public class DistanceConnector : Connector
	{
	}
}
