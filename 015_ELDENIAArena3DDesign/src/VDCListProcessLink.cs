namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Link of a simulation object to a process list of the model; named by the scene editor
	/// (018, BCSimulationObjectBase) through an alias, with no members used.
	/// </summary>
	public class VDCListProcessLink
	{
	}
}
