using System;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// A log item of several columns; its text is the column values joined by tabs.
	/// </summary>
	public class TabularLogItem : LogItemBase
	{
		private ColumnValuesCollection m_ColumnValues = new ColumnValuesCollection();

		public TabularLogItem(params object[] columnValues) : base(null)
		{
			m_ColumnValues.AddRange(columnValues);
		}

		public ColumnValuesCollection ColumnValues
		{
			get { return m_ColumnValues; }
		}

		public override string Text
		{
			get { return String.Join("\t", m_ColumnValues.ToArray()); }
		}
	}
}
