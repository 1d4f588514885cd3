/*
 * Declares an animated mesh node type that adds no behavior.
 */
namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic {
    [RLClass]
    public class GlobalVariableNode : AnimatedMeshNode {

        /// <summary>
        /// Forwards the batch and name unchanged to the base constructor.
        /// </summary>
        public GlobalVariableNode(Batch batch, string name) : base(batch, name) {

        }

    }

}
