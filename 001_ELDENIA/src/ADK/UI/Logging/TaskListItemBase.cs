using System;
using System.Collections.Generic;
using System.Xml;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// An item of the task list: a description with a priority and a done mark, optionally
	/// linked to an object (navigation info). Persistent items are stored with the document as
	/// taskListItem elements (class, priority, checked, description and the navigation info).
	/// </summary>
	public abstract class TaskListItemBase : LogItemBase
	{
		private const string XML_NODE_TASK_LIST_ITEM = "taskListItem";
		private const string XML_ATTRIBUTE_CLASS = "class";
		private const string XML_ATTRIBUTE_PRIORITY = "priority";
		private const string XML_ATTRIBUTE_CHECKED = "checked";
		private const string XML_ATTRIBUTE_DESCRIPTION = "description";

		private string m_description;
		private TaskListItemPriority m_priority;
		private bool m_checked;

		protected TaskListItemBase(string description, TaskListItemPriority priority, bool isChecked, NavigationInfo navigationInfo)
			: base(navigationInfo)
		{
			m_description = description;
			m_priority = priority;
			m_checked = isChecked;
		}

		public virtual string Description
		{
			get { return m_description; }
			set { m_description = value; }
		}

		public TaskListItemPriority Priority
		{
			get { return m_priority; }
			set { m_priority = value; }
		}

		public bool Checked
		{
			get { return m_checked; }
			set { m_checked = value; }
		}

		public override string Text
		{
			get { return m_description; }
		}

		/// <summary>
		/// True when the item is stored with the document.
		/// </summary>
		public abstract bool IsPersistent { get; }

		/// <summary>
		/// True when the user may edit the description.
		/// </summary>
		public abstract bool CanChangeDescription { get; }

		/// <summary>
		/// Key of the item's icon in the graphics service (null: none).
		/// </summary>
		public virtual string IconKey
		{
			get { return null; }
		}

		public virtual string IconToolTip
		{
			get { return null; }
		}

		public virtual void WriteToXml(XmlTextWriter writer)
		{
			writer.WriteStartElement(XML_NODE_TASK_LIST_ITEM);
			writer.WriteAttributeString(XML_ATTRIBUTE_CLASS, GetType().FullName);
			writer.WriteAttributeString(XML_ATTRIBUTE_PRIORITY, m_priority.ToString());
			writer.WriteAttributeString(XML_ATTRIBUTE_CHECKED, m_checked.ToString());
			writer.WriteAttributeString(XML_ATTRIBUTE_DESCRIPTION, m_description);
			if (NavigationInfo != null)
				NavigationInfo.WriteToXml(writer);
			writer.WriteEndElement();
		}

		/// <summary>
		/// Reads the taskListItem elements that follow (up to the end of their parent) and creates
		/// the items through their class's (description, priority, checked, navigation info)
		/// constructor.
		/// </summary>
		public static TaskListItemBase[] CreateFromXml(XmlTextReader reader)
		{
			List<TaskListItemBase> items = new List<TaskListItemBase>();
			reader.MoveToContent();
			while (reader.NodeType == XmlNodeType.Element && reader.Name == XML_NODE_TASK_LIST_ITEM)
			{
				string className = reader.GetAttribute(XML_ATTRIBUTE_CLASS);
				TaskListItemPriority priority = (TaskListItemPriority)Enum.Parse(typeof(TaskListItemPriority), reader.GetAttribute(XML_ATTRIBUTE_PRIORITY), true);
				bool isChecked = bool.Parse(reader.GetAttribute(XML_ATTRIBUTE_CHECKED));
				string description = reader.GetAttribute(XML_ATTRIBUTE_DESCRIPTION);
				NavigationInfo navigationInfo = null;
				if (reader.IsEmptyElement)
					reader.Read();
				else
				{
					reader.Read();
					reader.MoveToContent();
					if (reader.NodeType == XmlNodeType.Element)
					{
						navigationInfo = NavigationInfo.CreateFromXml(reader);
						reader.Skip();
						reader.MoveToContent();
					}
					reader.ReadEndElement();
				}
				Type type = ReflectionHelper.GetTypeFromAssembly(className);
				if (type == null)
					type = typeof(UserTaskListItem);
				items.Add((TaskListItemBase)Activator.CreateInstance(type, new object[] { description, priority, isChecked, navigationInfo }));
				reader.MoveToContent();
			}
			return items.ToArray();
		}
	}
}
