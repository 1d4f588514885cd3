/*
 * Checks the store rules that the document jobs rely on. Values are written and read in a fixed
 * format whatever the thread culture, and the mask decides what reaches the header. Names are
 * unique per owner or per collection, a referenced resource file cannot be removed, and only the
 * current object-model version is accepted.
 */
using System;
using System.Globalization;
using System.Threading;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;
using Xunit;

namespace ELDENIA.DataStore.Tests
{
	/// <summary>
	/// The store's rules the jobs rest on: how each property kind is written and read, the
	/// serialization mask, uniqueness scopes, reference checks before removal, version comparison.
	/// </summary>
	public class RuleTests
	{
		[Fact]
		public void EachPropertyKindIsWrittenAndReadBackInTheStoreCulture()
		{
			Visualization viz = Visualization.CreateDocument();
			Scene scene = viz.SetSceneDesignScene();
			// The culture test uses an integer, an enum, a double, a vector, a string array and a
			// memo holding XML, so that each kind of property gets written.
			scene.BackColor = 255;
			scene.BaseUnit = UnitType.Meter;
			Queue queue = scene.Queues.Add();
			queue.Name = "Q";
			queue.MaxArrivalTime = 2.5;
			queue.Position = new Vector(0.5, -1, 1e-3);
			Control control = viz.Dashboards.Add("Board").Layout.SetComponentControl();
			control.Expressions = new[] { "NQ(Q)", "TNOW" };
			viz.DocumentMemo = "<memo lines='2'>a &amp; b</memo>";

			CultureInfo culture = Thread.CurrentThread.CurrentCulture;
			string sceneXml, vizXml;
			try
			{
				// Under de-DE the decimal separator is a comma, so the asserted "2.5" shows that
				// the writer ignores the thread culture. The finally block restores the culture
				// for later tests on the same thread.
				Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
				sceneXml = DocumentJobTests.Xml(scene, 1);
				vizXml = DocumentJobTests.Xml(viz, 1);
			}
			finally { Thread.CurrentThread.CurrentCulture = culture; }

			Assert.Contains("<MaxArrivalTime>2.5</MaxArrivalTime>", sceneXml);
			// A Vector is written as x|y|z, and 1e-3 appears as 0.001.
			Assert.Contains("<Position>0.5|-1|0.001</Position>", sceneXml);
			Assert.Contains("<BaseUnit>Meter</BaseUnit>", sceneXml);
			// The memo is written as nested XML rather than escaped text, which is why its
			// attribute comes back with double quotes.
			Assert.Contains("<DocumentMemo><memo lines=\"2\">a &amp; b</memo></DocumentMemo>", vizXml);
			// A string array becomes one Item element per entry, in order.
			Assert.Contains("<Expressions><Item>NQ(Q)</Item><Item>TNOW</Item></Expressions>", vizXml);

			// Reading the scene XML back keeps every value but gives the objects new IDs.
			Scene read = viz.RenderSceneDesignSceneXferString(sceneXml, RenderType.NonRendered);
			Assert.Equal(255, read.BackColor);
			Assert.Equal(UnitType.Meter, read.BaseUnit);
			Queue readQueue = read.Queues[0];
			Assert.Equal(2.5, readQueue.MaxArrivalTime);
			Assert.Equal(0.001, readQueue.Position.Z);
			Assert.NotEqual(queue.ID, readQueue.ID);
		}

		[Fact]
		public void HeaderPropertiesReachTheHeaderOnlyWithMaskBit4()
		{
			Visualization viz = Visualization.CreateDocument();
			RootSerializer rs = ((IRootObject)viz).RootSerializer;
			viz.AppBuildNumberCreated = "1234";

			DocumentJobTests.Xml(viz, 1);
			// Mask 1 writes the document without passing AppBuildNumberCreated to the header, so
			// the header value stays empty.
			Assert.Equal(string.Empty, rs.GetHeaderPropertyValue("AppBuildNumberCreated"));
			Assert.DoesNotContain("<Name>", DocumentJobTests.Xml(viz, 2).Replace("<Visualization>", ""));

			// Only the document serialization mask copies the header property into the root
			// serializer.
			DocumentJobTests.Xml(viz, RootSerializer.DocumentSerializationMask);
			Assert.Equal("1234", rs.GetHeaderPropertyValue("AppBuildNumberCreated"));
		}

		[Fact]
		public void OwnerScopeIsPerCollectionAndClassScopeIsPerDocument()
		{
			Visualization viz = Visualization.CreateDocument();
			SceneNodeTemplate first = viz.Library.Templates.Add("First", SceneNodeType.Resource);
			SceneNodeTemplate second = viz.Library.Templates.Add("Second", SceneNodeType.Resource);
			first.States.Add("Idle");
			SceneNodeState other = second.States.Add("Idle");
			Assert.Equal("Idle", other.Name);
			// State names are unique per template. Second may reuse "Idle" from First, but a
			// second "Idle" in the same template throws and adds nothing.
			Assert.Throws<Exception>(() => second.States.Add("Idle"));
			Assert.Equal(1, second.States.Count);

			Scene scene = viz.SetSceneDesignScene();
			scene.Transporters.Add("Truck", null);
			// A duplicate transporter name in the scene is renamed to "Truck 1" instead of
			// throwing.
			Transporter copy = scene.Transporters.Add("Truck", null);
			Assert.Equal("Truck 1", copy.Name);
		}

		[Fact]
		public void AResourceFileInUseCannotBeRemoved()
		{
			Visualization viz = Visualization.CreateDocument();
			ResourceFile file = viz.Library.GraphicResources.Add("idle.3ds", ResourceType.Mesh);
			SceneNodeTemplate template = viz.Library.Templates.AddFromXmlTemplate(
				DocumentJobTests.ResourceTemplate.Replace("{RESFILE_ID}", file.ID), false);

			Assert.True(file.IsUsed);
			// The template's mesh refers to the file, so Remove throws an error mentioning
			// cardinality. The file stays undisposed and can still be found by its ID.
			Exception error = Assert.Throws<Exception>(() => file.Remove());
			Assert.Contains("cardinality", error.Message);
			Assert.False(file.IsDisposed);
			Assert.Same(file, viz.GetObjectByID(file.ID));

			// Removing the template drops the only reference, so the file is no longer in use.
			template.Remove();
			Assert.False(file.IsUsed);
		}

		[Fact]
		public void OnlyTheCurrentObjectModelVersionIsAccepted()
		{
			IRootObject root = Visualization.CreateDocument();
			// The version of a freshly created document passes without an exception.
			root.CompareVersions();

			root.RootSerializer.SetHeaderPropertyValue("omversion", "10");
			// A lower omversion asks for conversion, and a higher one is refused as newer than
			// supported.
			Assert.Equal("Data must be converted to current version.", Assert.Throws<Exception>(() => root.CompareVersions()).Message);

			root.RootSerializer.SetHeaderPropertyValue("omversion", "12");
			Assert.Equal("Data are newer version than supported.", Assert.Throws<Exception>(() => root.CompareVersions()).Message);
		}
	}
}
