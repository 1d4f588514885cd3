/*
 * Exception carrying a PathElement.ValidationError, set once by the constructor and read back
 * through the ValidationError property; it sets no message.
 */
using System;

namespace TorvaZa.SolviTo.FTACommon {
   public class PathValidationException : Exception {
      PathElement.ValidationError error;

      public PathElement.ValidationError ValidationError {
         get {
            return error;
         }
      }

      public PathValidationException (PathElement.ValidationError error) {
         this.error = error;
      }
   }
}
