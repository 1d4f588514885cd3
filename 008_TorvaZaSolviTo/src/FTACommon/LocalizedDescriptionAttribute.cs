/*
 * Returns the text of a value's LocalizedDescriptionAttribute, looked up on the field named by the
 * value's ToString, falling back to that string when the field carries none.
 */
using System;
using System.ComponentModel;
using System.Reflection;

namespace TorvaZa.SolviTo.FTACommon {
   public class LocalizedDescriptionAttribute : DescriptionAttribute {
      public LocalizedDescriptionAttribute (String description)
         : base (description) {

      }

      public override string Description {
         get {
            return base.Description;
         }
      }

      public static string DescriptionForObject (Object obj) {
         // For an enum member such as Color.Red, this finds the public field named Red.
         FieldInfo fi = obj.GetType().GetField(obj.ToString());
         LocalizedDescriptionAttribute[] attributes = (LocalizedDescriptionAttribute[])fi.GetCustomAttributes(typeof(LocalizedDescriptionAttribute), false);
         if (attributes.Length > 0)
            return attributes[0].Description;
         else
            return obj.ToString();
      }
   }
}
