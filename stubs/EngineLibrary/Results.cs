// Stand-in for the 3D engine control library: the results RunCommandBatch hands back, one per command.
using System.Collections.Generic;
using System.Drawing;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    /// <summary>Result of a command; a plain one says whether the command found what it names.</summary>
    public class CCommandResult
    {
        public CommandResultType Type = CommandResultType.None;
        public bool Success = true;

        public CCommandResult() { }

        public CCommandResult(bool success)
        {
            Success = success;
        }
    }

    /// <summary>A number, e.g. the ID of a node that was added.</summary>
    public class CCommandResultInt : CCommandResult
    {
        public int Value;

        public CCommandResultInt(int value)
        {
            Type = CommandResultType.Int;
            Value = value;
        }
    }

    /// <summary>Two vectors: camera position and target, or bounding box minimum and maximum.</summary>
    public class CCommandResultTwoVectors : CCommandResult
    {
        public Vector Vect1;
        public Vector Vect2;

        public CCommandResultTwoVectors(Vector vect1, Vector vect2)
        {
            Type = CommandResultType.TwoVectors;
            Vect1 = vect1;
            Vect2 = vect2;
        }
    }

    /// <summary>An image the engine made (a blank one from this stand-in).</summary>
    public class CCommandResultBitmapData : CCommandResult
    {
        public Bitmap Bitmap;

        public CCommandResultBitmapData(Bitmap bitmap)
        {
            Type = CommandResultType.BitmapData;
            Bitmap = bitmap;
        }
    }
}
