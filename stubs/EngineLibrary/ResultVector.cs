// Stand-in for the 3D engine control library: the one-vector result the 3D package (018) reads back, e.g. the
// position of a node moved on top of the scene (CCommandMoveOnTop).
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    /// <summary>One vector, e.g. the new position of a node moved on top.</summary>
    public class CCommandResultVector : CCommandResult
    {
        public Vector Vect;

        public CCommandResultVector(Vector vect)
        {
            Type = CommandResultType.Vector;
            Vect = vect;
        }
    }
}
