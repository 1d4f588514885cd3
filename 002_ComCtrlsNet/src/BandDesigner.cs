/*
 * Declares a BandDesigner class whose only member is a parameterless constructor that calls the
 * object constructor.
 */
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;
using System.Drawing.Design;

namespace ComCtrlsNet
{
    public class BandDesigner
    {
        public BandDesigner()
            : base()
        { }
    }
}
