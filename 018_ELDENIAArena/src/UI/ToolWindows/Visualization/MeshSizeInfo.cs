/*
 * Describes how a mesh resource should be sized for display: a resource file with a rotation and
 * an animation frame, plus either a scale factor or an explicit size vector. The scale-based
 * constructors leave Size null, the size-based ones set Scale to 0, and the animation frame
 * defaults to 0 when it is not given.
 */
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.Trace;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// Public fields with no validation. Callers may change them after construction, including
    /// setting both Scale and Size.
    /// </summary>
    public class MeshSizeInfo
    {
       public ResourceFile ResourceFile;
        public double Scale;
        public Vector Rotation;
        public int AnimationFrame;
        public Vector Size;
        

        public MeshSizeInfo(ResourceFile resFile, double scale, Vector rotation)
        {
                        ResourceFile = resFile;
                        Scale = scale;
                        Rotation = rotation;
                        AnimationFrame = 0;
                        Size = null;
            
        }

        public MeshSizeInfo(ResourceFile resFile, double scale, Vector rotation, int animFrame)
        {
                        ResourceFile = resFile;
                        Scale = scale;
                        Rotation = rotation;
                        AnimationFrame = animFrame;
                        Size = null;
        }

        /// <summary>
        /// An explicit size replaces scaling, so Scale stays at zero rather than one.
        /// </summary>
        public MeshSizeInfo(ResourceFile resFile, Vector size, Vector rotation)
        {
                        ResourceFile = resFile;
                        Size = size;
                        Rotation = rotation;
                        AnimationFrame = 0;
                        Scale = 0;
        }

        public MeshSizeInfo(ResourceFile resFile, Vector size, Vector rotation, int animFrame)
        {
                        ResourceFile = resFile;
                        Size = size;
                        Rotation = rotation;
                        AnimationFrame = animFrame;
                        Scale = 0;
        }
    }
}
