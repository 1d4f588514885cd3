/*
 * Wraps a script model in a disposable object for scripting clients. The public constructor checks
 * a script-access permission before creating the default model, while the internal constructor
 * takes a model supplied by the caller. Search path edits follow one pattern: take a copy of the
 * model's path list, change the copy through an internal overload that reports whether anything
 * changed, and write it back only when something did. The properties, Dispose and the public
 * search path methods first check that the object has not been disposed. Borrow and Return build a
 * feature record and pass it to the model.
 */
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.FTACore;
using System;
using System.Collections.Generic;
using static TorvaZa.SolviTo.FTACore.Security;

namespace FTACore
{
   public class FTAScript
   {
      private IScriptModel model;
      /// <summary>
      /// Set by Dispose; once true, each guarded member throws ObjectDisposedException.
      /// </summary>
      private bool isDisposed;

      public FTAScript()
      {
         if (!Allows.ScriptAccess)
            throw new UnauthorizedAccessException();

         model = new Model();
      }

      internal FTAScript(IScriptModel model)
      {
         this.model = model;
      }

      private void CheckForDisposed()
      {
         if (isDisposed)
            throw new ObjectDisposedException("FTAScript");
      }

      public void Dispose()
      {
         // The check comes first, so a second Dispose call throws rather than shutting the model
         // down twice.
         CheckForDisposed();
         isDisposed = true;
         model.Shutdown();
      }

      public string FTACoreVersion
      {
         get
         {
            CheckForDisposed();
            return model.FTACoreVersion;
         }
      }

      public string DefaultActivationsFolder
      {
         get
         {
            CheckForDisposed();
            return model.LocalActivationFolder;
         }
      }

      public List<string> SearchPath
      {
         /*
          * @ used to mean server in activation manager
          */
         get
         {
            CheckForDisposed();
            var searchPathStrings = new List<string>();
            var searchPath = model.GetSearchPathCopy();
            // Only selected elements are listed. A server element gets an "@" prefix, so a
            // selected server element with text "lic1" yields "@lic1", while a local element is
            // listed as its text alone.
            foreach (PathElement element in searchPath)
            {
               if (element.Selected)
               {
                  if (element is PathElementServer)
                  {
                     searchPathStrings.Add(string.Format("@{0}", element.Text));
                  }
                  else
                  {
                     searchPathStrings.Add(element.Text);
                  }
               }
            }
            return searchPathStrings;
         }
      }

      internal bool AddSearchPathElement(string pathToAdd, PathList pathList)
      {
         if (pathToAdd == null)
            throw new ArgumentNullException("Path to be added was null.");

         // Trimming happens before the empty check, so input made only of whitespace is rejected
         // as empty.
         pathToAdd = pathToAdd.Trim();

         if (pathToAdd.Length == 0)
            throw new ArgumentException("Path to be added was empty.");

         bool pathListChanged = false;
         // Matching uses EquivalentDestination rather than plain string equality, so an entry for
         // the same destination is reused instead of duplicated. A deselected match is selected
         // again, while a match that is already selected leaves the list unchanged and the method
         // returns false.
         int foundIndex = pathList.FindIndex(element => element.EquivalentDestination(pathToAdd));
         if (foundIndex >= 0)
         {
            /* A matching element is already in the path.
             * If it is de-selected select it.
             */
            if (pathList[foundIndex].Selected == false)
            {
               pathList[foundIndex].Selected = true;
               pathListChanged = true;
            }
         }
         else
         {
            PathElement newPathElement = null;
            // Server name validation is tried first, so text that is valid both as a server name
            // and as a local path becomes a server element. Every new element is created already
            // selected.
            if (PathElementServer.ValidateServerName(pathToAdd) == PathElement.ValidationError.Success)
            {
               newPathElement = new PathElementServer(pathToAdd, String.Empty, true);
            }
            else if (PathElementLocal.ValidateLocalPath(pathToAdd) == PathElement.ValidationError.Success)
            {
               newPathElement = new PathElementLocal(pathToAdd, String.Empty, true);
            }
            else
            {
               throw new ArgumentException("Path being added appears to be invalid.");
            }

            if (newPathElement != null)
            {
               pathList.Add(new PathElement[] { newPathElement });
               pathListChanged = true;
            }
         }

         return pathListChanged;
      }

      public void AddSearchPathElement(string pathToAdd)
      {
         CheckForDisposed();

         // Work is done on a copy, and the model is written only when the list actually changed,
         // so adding a path that is already selected writes nothing.
         PathList pathList = model.GetSearchPathCopy();
         bool wasListChanged = AddSearchPathElement(pathToAdd, pathList);
         if (wasListChanged)
         {
            model.MeteredWriteSearchPath(pathList);
         }
      }

      internal bool RemoveSearchPathElement(string pathToRemove, PathList pathList)
      {
         if (pathToRemove == null)
            throw new ArgumentNullException("Path to be removed was null.");

         pathToRemove = pathToRemove.Trim();

         if (pathToRemove.Length == 0)
            throw new ArgumentException("Path to be removed was empty.");

         // Find returns the first equivalent element, so only that one entry is removed by each
         // call.
         PathElement foundItem = pathList.Find(element => element.EquivalentDestination(pathToRemove));
         if (foundItem == null)
         {
            /* Not in the path! Nothing to do. */
            return false;
         }
         pathList.Remove(foundItem);
         return true;
      }

      public void RemoveSearchPathElement(string pathToRemove)
      {
         CheckForDisposed();

         PathList pathList = model.GetSearchPathCopy();
         bool wasListChanged = RemoveSearchPathElement(pathToRemove, pathList);
         if (wasListChanged)
         {
            model.MeteredWriteSearchPath(pathList);
         }
      }

      internal void Borrow(string featureName, string version, int days, int hours, DateTime utcNow)
      {
         FeatureInfo feature = new FeatureInfo();
         feature.FeatureName = featureName;
         feature.Version = version;
         // Days and hours combine into one span; for example, 2 days and 5 hours gives 53 hours.
         TimeSpan borrowTimeSpan = new TimeSpan(days, hours, 0, 0);
         BorrowParameters param = new BorrowParameters(borrowTimeSpan);
         model.BorrowFeature(feature, param);
      }

      public void Borrow(string featureName, string version, int days, int hours)
      {
         Borrow(featureName, version, days, hours, DateTime.UtcNow);
      }

      public void Return(string featureName)
      {
         // The feature is identified by its name alone; no version is set on the record.
         FeatureInfo feature = new FeatureInfo();
         feature.FeatureName = featureName;
         model.ReturnFeature(feature);
      }
   }
}
