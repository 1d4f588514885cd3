/*
 * Entity node built on an animated mesh node: InitEntityType initializes with the flag true, while
 * the ordinary Init override passes false.
 */
using System;

using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;
using ELDENIA.Arena3D.Design; //use for access configuration related classes.

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic {
    [RLClass]
    public class EntityNode : AnimatedMeshNode {
    
        public EntityNode(Batch batch, String name) : base(batch,name) {}
        public void InitEntityType(ISceneElement[] elements) {
             Init(elements, true);
        }

        public override void Init(ISceneElement[] elements)
        {
            Init(elements, false);
        }
 }
}
