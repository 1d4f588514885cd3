/*
 * Declares a type with no state or behavior beyond a parameterless constructor.
 */
namespace ELDENIA.ADK.UI.Logging
{
  public class ColumnHeadersCollection
   {
        public ColumnHeadersCollection()
        {
        }
    }
}
