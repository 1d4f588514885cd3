/*
 * Caches a container's embedded sections by ID as stream wrappers, loads their streams on demand,
 * tracks which ones were given a stream, and writes only those back on Save. The indexer returns
 * null for an ID known to neither the cache nor the container, while AddOrUpdate creates a new
 * section for it. Saved sections leave the cache with their streams closed, and Dispose closes
 * every cached stream.
 */
using System.Collections.Generic;
using System.IO;

namespace ELDENIA.DataStore
{
    public class StreamSections : System.IDisposable
    {
        // constructors

        public StreamSections(Container container)
        {
            m_container = container;
            m_items = new Dictionary<string, StreamSection>();
        }

        // members

        public void Dispose()
        {
            foreach (StreamSection item in m_items.Values)
            {
                if (item.Stream != null)
                    item.Stream.Close();
            }
            m_items.Clear();
        }

        private Container m_container;
        private Dictionary<string, StreamSection> m_items;

        // members

        protected StreamSection GetItem(string id, bool load)
        {
            // is it already cached
            if (m_items.ContainsKey(id)) return m_items[id];
            // is there stream section already in container
            EmbeddedSection section = m_container.GetEmbeddedSection(id);
            if (section != null)
            {
                // Reads load the stored stream; the write path wraps the existing section without
                // loading, because AddOrUpdate replaces the stream right away.
                StreamSection streamSection = new StreamSection(section, (load ? m_container.LoadEmbeddedSection(id) : null));
                m_items.Add(id, streamSection);
                return streamSection;
            }
            if (!load)
            {
                // Only the write path creates a new section, built from the ID passed twice and
                // "blob", starting with no stream.
                StreamSection streamSection = new StreamSection(EmbeddedSection.CreateEmbeddedSection(id, id, "blob"), null);
                m_items.Add(id, streamSection);
                return streamSection;
            }
            return null;
        }
        public bool Contains(string id)
        {
            if (m_items.ContainsKey(id)) return true;
            return m_container.ContainsEmbeddedSection(id);
        }
        public StreamSection this[string id] { get { return GetItem(id, true); } }
        public StreamSection AddOrUpdate(string id, Stream stream)
        {
            StreamSection streamSection = GetItem(id, false);
            streamSection.Stream = stream;
            return streamSection;
        }
        public void Remove(string id)
        {
            StreamSection streamSection = GetItem(id, true);
            // Closing and nulling goes through the Stream setter, which marks the section updated,
            // so the next Save writes it with no stream; an unknown ID does nothing.
            if ((streamSection != null) && (streamSection.Stream != null)) { streamSection.Stream.Close(); streamSection.Stream = null; }
        }
        public void Save()
        {
            List<StreamSection> updated = new List<StreamSection>();
            foreach (StreamSection item in m_items.Values) { if (item.Updated) updated.Add(item); }
            m_container.SerializeStreamSections(updated.ToArray());
            // Saved sections are dropped from the cache, so later reads load them again from the
            // container.
            foreach (StreamSection item in updated) { m_items.Remove(item.Section.ID); if (item.Stream != null) item.Stream.Close(); }
        }
    }
    public class StreamSection
    {
        // constructors

        public StreamSection(EmbeddedSection section, Stream stream) { m_dirty = false; ; m_section = section; m_stream = stream; }

        // members

        public EmbeddedSection Section { get { return m_section; } } private EmbeddedSection m_section;
        /// <summary>
        /// Any assignment marks the section dirty, including assigning the same stream or null.
        /// </summary>
        public Stream Stream { get { return m_stream; } set { m_stream = value; m_dirty = true; } } private Stream m_stream;
        public bool Updated { get { return m_dirty; } } private bool m_dirty;
    }
}
