using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A collection whose items are not cloned with it.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = true)]
	public class CloneIgnoreRecursiveAttribute : Attribute
	{
		private bool m_cloneIgnore;

		public CloneIgnoreRecursiveAttribute() : this(true)
		{
		}

		public CloneIgnoreRecursiveAttribute(bool cloneIgnore)
		{
			m_cloneIgnore = cloneIgnore;
		}

		public bool CloneIgnore { get { return m_cloneIgnore; } }
	}
}
