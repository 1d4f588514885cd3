using System.Collections.Generic;
using System.Collections;
using System.IO;

/// <summary>
/// Helper class to be an enumerable list.
/// This class is simply a generic typed wrapper around FileSystemWatcher.
/// </summary>
namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Only lets callers enumerate watchers in a foreach; Items hands out the list itself, so
    /// changes made through it are seen here.
    /// </summary>
    public class WatcherList : IEnumerable<FileSystemWatcher>
    {
        List<FileSystemWatcher> _items = new List<FileSystemWatcher>();

        public void Add(FileSystemWatcher item)
        {
            _items.Add(item);
        }

        public List<FileSystemWatcher> Items
        {
            get { return _items; }
        }

        public void Clear()
        {
            _items.Clear();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _items.GetEnumerator();
        }

        IEnumerator<FileSystemWatcher> IEnumerable<FileSystemWatcher>.GetEnumerator()
        {
            return _items.GetEnumerator();
        }
    }
}
