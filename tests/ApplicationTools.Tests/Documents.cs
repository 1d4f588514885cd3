using System;
using System.Collections.Generic;
using System.Linq;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.DataStore.Engine;

// The test assembly joins the shell's package, so /register writes the business and property
// wrapper classes below into the registry the shell reads.
[assembly: PackageMembership("Application", "1.0.0.0", 1)]

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// A small document: a root with items that refer to one another by ID.
	/// </summary>
	public class TestDocument : IRootMember
	{
		public List<TestItem> Items = new List<TestItem>();
		public string ID { get { return "DOC"; } }
		public string Name { get; set; }
		public object Owner { get { return null; } }
		public object Root { get { return this; } }
		public bool IsUsed { get { return false; } }
		public string[] IsUsedBy { get { return new string[0]; } }
		public void Remove() { }
		public string TaskListItems { get; set; }

		public object GetObjectByID(string id)
		{
			return Items.Find(i => i.ID == id);
		}

		public TestItem Add(string id, string name, params string[] usedBy)
		{
			TestItem item = new TestItem { Document = this, Id = id, Name = name, UsedBy = usedBy };
			Items.Add(item);
			return item;
		}
	}

	public class TestItem : IMemberMutable, IDataDisposable
	{
		public TestDocument Document;
		public string Id;
		public string[] UsedBy;
		public string ID { get { return Id; } }
		public string Name { get; set; }
		public object Owner { get { return Document; } }
		public object Root { get { return Document; } }
		public bool IsUsed { get { return UsedBy.Length > 0; } }
		public string[] IsUsedBy { get { return UsedBy; } }
		public void Remove() { Document.Items.Remove(this); }
		public bool IsDisposed { get { return !Document.Items.Contains(this); } }
	}

	[BusinessClass("ELDENIA.ADK.UI.Tests.TestDocument")]
	public class BCTestDocument : BCRootBase
	{
		public BCTestDocument(object data) : base(data) { }

		public override BCExplorerBase[] GetChildren()
		{
			return ((TestDocument)UnderlyingData).Items.ConvertAll(i => (BCExplorerBase)new BCTestItem(i)).ToArray();
		}
	}

	/// <summary>
	/// Cross references of a test item: the items that use it.
	/// </summary>
	public class TestXRefTarget : ELDENIA.ADK.UI.CrossReferenceServices.XRefTargetBase
	{
		public TestXRefTarget(BCObjectBase bc) : base(bc) { }
	}

	/// <summary>
	/// A test item as it shows among the cross references of another.
	/// </summary>
	public class TestXReferent : ELDENIA.ADK.UI.CrossReferenceServices.XReferentBase
	{
		public TestXReferent(BCObjectBase bc) : base(bc) { }
	}

	[BusinessClass("ELDENIA.ADK.UI.Tests.TestItem")]
	[ELDENIA.ADK.UI.CrossReferenceServices.CrossRefSource(typeof(TestXReferent))]
	[ELDENIA.ADK.UI.CrossReferenceServices.CrossRefTarget(typeof(TestXRefTarget))]
	public class BCTestItem : BCExplorerBase
	{
		public BCTestItem(object data) : base(data) { }

		public override string IconKey { get { return "Properties"; } }
	}

	[PropertyWrapperClass("ELDENIA.ADK.UI.Tests.TestItem")]
	[PGWResourceFile("ELDENIA.ADK.UI.Tests.PGWTestItem")]
	public class PGWTestItem : PGWBase
	{
		public PGWTestItem(BCBase bc, bool readOnly) : base(bc, readOnly) { }

		public string Name
		{
			get { return DataObject.Name; }
			set { DataObject.Name = value; }
		}
	}
}
