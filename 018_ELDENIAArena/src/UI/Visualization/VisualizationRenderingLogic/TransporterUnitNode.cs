namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    using TorvaZa.VisManaged;
    using EngineLibrary;

    /// <summary>
    /// Marks the class with the RLClass attribute, so the rendering logic can pick up this node
    /// type; it adds only the load-action step to the base animated mesh node.
    /// </summary>
    [RLClassAttribute]
    public class TransporterUnitNode : AnimatedMeshNode
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the node class.
        /// </summary>
        public TransporterUnitNode(Batch batch, string name)
            : base(batch, name)
        {
        }
        #endregion

        #region Create Method

        /// <summary>
        /// Basic node visualization.
        /// </summary>
        /// <param name="batch">Visualization batch context information.</param>
        public override void Create(Batch batch)
        {    //create the node with the right graphical production based on the symbol

            this.CreateNode(batch);
            // Runs after CreateNode because the load actions act on the node that call builds.
            this.SetActionsOnNode(batch, EActionType.Load, false);
        }
        #endregion
    }
}
