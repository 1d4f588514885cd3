/*
 * Converts a property name and its optional item names to and from the text form
 * Name[item1,item2], with ToString producing that form and FromString parsing it back into a new
 * descriptor.
 */
using System;
using System.Linq;
using ELDENIA.Arena.DataAccess;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    public class StructurePropertyChangeDescriptor
    {
        public const char SEPARATOR = ',';
        public const char BRACKET_LEFT  = '[';
        public const char BRACKET_RIGHT = ']';

        public string   Name    { get; private set; }
        public string[] Items   { get; private set; }

        public StructurePropertyChangeDescriptor(string name, params string[] items)
        {
            Name    = name;
            Items   = items;
        }

        public override string ToString()
        {
            // When Items is null or empty, only the name is returned.
            if (Items!=null && Items.Length>0)
            {
                // Argument {3} (the joined items) goes before {2} (the right bracket), so name
                // "Pos" with items x and y gives "Pos[x,y]".
                return string.Format("{0}{1}{3}{2}",
                    Name, BRACKET_LEFT, BRACKET_RIGHT,
                    string.Join(SEPARATOR.ToString(), Items));
            }
            return Name;
        }

        public static StructurePropertyChangeDescriptor FromString(string propertyDescriptorString)
        {
            string  propName            = null;
            string[] itemNames           = null;

            int idxBracketLeftStart = propertyDescriptorString.IndexOf(BRACKET_LEFT);
            if (idxBracketLeftStart>-1)
            {
                propName = propertyDescriptorString.Substring(0, idxBracketLeftStart);

                int idxBracketRightFinal = propertyDescriptorString.Length - 1;
                // The right bracket must be the last character, with at least one character inside
                // the brackets, so "Pos[]" and "Pos[x" both throw.
                if (propertyDescriptorString[idxBracketRightFinal] == BRACKET_RIGHT &&
                    idxBracketRightFinal > idxBracketLeftStart + 1)
                {
                    // For "Pos[x,y]" the name is "Pos" and the items are x and y; empty entries
                    // stay, so "Pos[x,]" gives x and an empty string.
                    itemNames = propertyDescriptorString.Substring(idxBracketLeftStart + 1,
                        idxBracketRightFinal-(idxBracketLeftStart+1)).Split(SEPARATOR);
                }
                else
                {
                    throw new FormatException("Property items aren't encapsulated correctly in the input string parameter. Expected data format: PropertyName[item1,item2,...]");
                }
            }
            else
            {
                // Without a left bracket the whole string is the name and Items stays null.
                propName = propertyDescriptorString;
            }
            return new StructurePropertyChangeDescriptor(propName, itemNames);
        }
    }
}
