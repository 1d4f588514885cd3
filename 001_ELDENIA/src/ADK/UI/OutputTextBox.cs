using System.ComponentModel.Design;
using System.Windows.Forms;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI
{
  /// <summary>
  /// Rich text box used to display output text.
  /// </summary>
  public class OutputTextBox : RichTextBox
{
    #region Constructors

    /// <summary>
    /// Constructor and default
    /// </summary>
    public OutputTextBox()
      : base()
    {
    }
    #endregion Constructors
  }
}
