/*
 * Holds a snapshot of a scene node's mesh: position, rotation, scale, resource file ID and
 * animation settings. One constructor reads these from a SceneNodeState; the other reads them from
 * text produced by ToString, which joins the ten values in a fixed order with ';'. Round-tripping
 * works only while no field's text contains ';', since that would change the field count the
 * parser demands.
 */
using System;
using ELDENIA.Arena3D.Design;
using System.Text;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
   /// <summary>
   /// Intended for serializing a simulation object state into a text string.
   /// Note: format is delimited text, each value seperated by a single character.
   /// </summary>
   public class StateParams
   {
      public Vector Position { get; private set; }
      public Vector Rotation { get; private set; }
      public double Scale { get; private set; }
      public string ResourceFileID { get; private set; }
      public bool Animation { get; private set; }
      public int FrameBegin { get; private set; }
      public int FrameEnd { get; private set; }
      public int Speed { get; private set; }
      public bool Loop { get; private set; }
      public bool Sync { get; private set; }

      public StateParams(SceneNodeState state)
      {
         Position = state.Mesh.Position.Clone();
         Rotation = state.Mesh.Rotation.Clone();
         Scale = state.Mesh.Scale;
         ResourceFileID = state.Mesh.ResourceFileID;
         if(state.Mesh.Animation != null)
         {
            MeshAnimation anim = state.Mesh.Animation;
            Animation = true;
            FrameBegin = anim.StartFrame;
            FrameEnd = anim.EndFrame;
            Speed = anim.Speed;
            Loop = anim.IsLoop;
            Sync = anim.IsSync;
         }
         else
         {
            // Without an animation, the frame range is 0 to 0 and Speed is 1, so ToString ends in
            // "False;0;0;1;False;False".
            Animation = false;
            FrameBegin = 0;
            FrameEnd = 0;
            Speed = 1;
            Loop = false;
            Sync = false;
         }
      }

      /// <summary>
      /// Reads text written by ToString: ten fields split on ';', in the same order. Null or empty
      /// input, another number of fields, or any conversion exception, ends in the single Exception
      /// thrown below.
      /// </summary>
      public StateParams(string stateInfo)
      {
         // Stays false unless all ten fields convert; a wrong field count skips the try body and
         // leaves it false, with the same result as an exception.
         bool successfulParse = false;
         const char SEPARATOR = ';';
         if (!string.IsNullOrEmpty(stateInfo))
         {
            try
            {
               string[] stateParts = stateInfo.Split(SEPARATOR);
               // Requires exactly ten parts, that is nine separators, as ToString writes; a
               // ResourceFileID containing ';' yields eleven parts and fails.
               if(stateParts.Length == 10)
               {
                  Position = Vector.Empty;
                  Position.FromString(stateParts[0]);
                  Rotation = Vector.Empty;
                  Rotation.FromString(stateParts[1]);
                  Scale = Convert.ToDouble(stateParts[2]);
                  ResourceFileID = stateParts[3];
                  Animation = Convert.ToBoolean(stateParts[4]);
                  FrameBegin = Convert.ToInt32(stateParts[5]);
                  FrameEnd = Convert.ToInt32(stateParts[6]);
                  Speed = Convert.ToInt32(stateParts[7]);
                  Loop = Convert.ToBoolean(stateParts[8]);
                  Sync = Convert.ToBoolean(stateParts[9]);
                  successfulParse = true;
               }
            }
            catch { }
         }

         if (!successfulParse)
         {
            throw new Exception("StateTxtInfo constructor failed to parse input text data");
         }
      }

      /// <summary>
      /// Writes the fields in the order the string constructor reads them; changing the order or
      /// count here requires matching changes there.
      /// </summary>
      public override string ToString()
      {
         const char SEPARATOR = ';';
         StringBuilder sb = new StringBuilder();
         sb.Append(this.Position.ToString() + SEPARATOR);
         sb.Append(this.Rotation.ToString() + SEPARATOR);
         sb.Append(this.Scale.ToString() + SEPARATOR);
         sb.Append(this.ResourceFileID + SEPARATOR);
         sb.Append(this.Animation.ToString() + SEPARATOR);
         sb.Append(this.FrameBegin.ToString() + SEPARATOR);
         sb.Append(this.FrameEnd.ToString() + SEPARATOR);
         sb.Append(this.Speed.ToString() + SEPARATOR);
         sb.Append(this.Loop.ToString() + SEPARATOR);
         // The last field has no trailing separator, so Split yields exactly ten parts.
         sb.Append(this.Sync.ToString());
         return sb.ToString();
      }
   }
}
