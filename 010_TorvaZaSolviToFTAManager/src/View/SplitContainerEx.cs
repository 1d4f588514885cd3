using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A split container that doesn't keep the focus after its splitter was dragged.
    /// </summary>
    public class SplitContainerEx : SplitContainer
    {
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (this.Parent != null)
            {
                this.Parent.Focus();
            }
        }
    }
}
