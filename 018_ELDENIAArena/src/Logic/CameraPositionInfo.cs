/*
 * Plain data holder for one camera's placement, aim, camera type, index and ortho width.
 */
using System;

namespace ELDENIA.Arena.Logic
{
    using ELDENIA.Arena3D.Design;

    public class CameraPositionInfo
    {
        public Vector Position;

        public Vector Rotation;

        public Vector Target;

        public CameraType Type;

        public int Index;

        public double Width = 300;

    }

}
