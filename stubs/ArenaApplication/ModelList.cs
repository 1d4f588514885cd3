// Part of the simulation program's stand-in: the collection of open models (Arena.Models).
using System.Collections;
using System.Collections.Generic;

namespace ArenaApplication
{
    public partial class ModelList : Arena.Models
    {
        private readonly List<Model> m_models = new List<Model>();

        public int Count { get { return m_models.Count; } }

        internal void Add(Model model) { m_models.Add(model); }

        /// <summary>The model at a 1-based position.</summary>
        public Model Item(int index) { return m_models[index - 1]; }

        public IEnumerator GetEnumerator() { return m_models.GetEnumerator(); }

        IEnumerator Arena.IModels.GetEnumerator() { return GetEnumerator(); }
    }
}
