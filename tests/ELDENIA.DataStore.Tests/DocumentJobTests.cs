/*
 * Exercises the data store's document jobs: creating documents, editing scene collections, copy
 * and paste through XML strings, templates, names, clones, sorting, search and reference clean-up.
 * Each test builds a fresh Visualization, mostly with a design scene. The Xml helper serializes
 * any store object with a given mask, and ResourceTemplate supplies template XML. RuleTests reuses
 * both.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.DataStore.Engine;
using Xunit;

namespace ELDENIA.DataStore.Tests
{
	/// <summary>
	/// The document jobs through the calls 018 makes on 015 (Visualization, Scene and
	/// its collections, Library) over the 016 bases.
	/// </summary>
	public class DocumentJobTests
	{
		/// <summary>
		/// Template XML with two states, where only the first has a mesh. The {RESFILE_ID}
		/// placeholder must be replaced with the ID of a resource file in the same library before
		/// use, so that the mesh can resolve its ResourceFile.
		/// </summary>
		internal const string ResourceTemplate = @"<?xml version='1.0' encoding='utf-16'?>
<SceneNodeTemplate>
  <ID>33_DEFAULT_RESOURCE</ID>
  <Name>Resource Style 1</Name>
  <Type>Resource</Type>
  <IsDefault>True</IsDefault>
  <States>
    <SceneNodeState>
      <ID>49_RES_STATE_0</ID>
      <Name>Idle</Name>
      <Mesh>
        <ID>20_RES_IDLE</ID>
        <Index>0</Index>
        <Position>0|0|0.5</Position>
        <Rotation>0|0|90</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
    <SceneNodeState>
      <ID>49_RES_STATE_1</ID>
      <Name>Busy</Name>
    </SceneNodeState>
  </States>
</SceneNodeTemplate>";

		/// <summary>
		/// Wraps the object's own WriteXml output in a root element named after its runtime type.
		/// The mask is passed through unchanged. An object that does not implement the engine's
		/// IXmlSerializable fails the cast.
		/// </summary>
		internal static string Xml(object obj, int mask)
		{
			StringBuilder text = new StringBuilder();
			// Writing to a StringBuilder would otherwise emit a UTF-16 declaration. Leaving it out
			// keeps the text a bare element that RenderXferString can read and that substring
			// checks can match.
			using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
			{
				// For a Queue this produces <Queue>…</Queue>, the shape the transfer-string
				// readers take back.
				writer.WriteStartElement(obj.GetType().Name);
				((ELDENIA.DataStore.Engine.IXmlSerializable)obj).WriteXml(writer, mask);
				writer.WriteEndElement();
			}
			// Read only after the using block, because disposing the writer flushes the closing
			// tags into the builder.
			return text.ToString();
		}

		[Fact]
		public void CreateVisualizationAndLibraryDocuments()
		{
			Visualization viz = Visualization.CreateDocument();
			Assert.Equal(Visualization.CurrentOMVersion, viz.OMVersion);
			Assert.Equal("28", viz.BuildNumber);
			// A new document starts clean, with a freshly parsed GUID as its DocumentID; only
			// setting the design scene marks it dirty.
			Assert.False(viz.Dirty);
			Guid id;
			Assert.True(Guid.TryParse(viz.GetPropertyValueByName(CommonHeaderPropertiesEnum.DocumentID), out id));
			Assert.NotNull(viz.Library.Templates);
			Assert.Equal(0.05, viz.TimeUnitsPerFrame);

			Scene scene = viz.SetSceneDesignScene();
			Assert.Same(scene, viz.SceneDesign);
			Assert.Equal(BackType.None, scene.BackType);
			Assert.True(viz.Dirty);

			LibraryDocument lib = LibraryDocument.CreateDocument();
			Assert.StartsWith(LibraryDocument.IdPrefix, lib.ID);
			Assert.Equal("11", lib.GetPropertyValueByName(CommonHeaderPropertiesEnum.OMVersion));
		}

		[Fact]
		public void SceneCollectionsAddInsertMoveRemoveAndFind()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Queue a = scene.Queues.Add(); a.Name = "A";
			Queue b = scene.Queues.Add(); b.Name = "B";
			// InsertAt(0) puts C in front, giving C, A, B.
			Queue c = scene.Queues.InsertAt(0); c.Name = "C";
			Assert.Equal(new[] { c, a, b }, scene.Queues.ToArray());

			// Move(2, c) sends C to the last of three slots, giving A, B, C. Index 3 lies past the
			// end, so that move returns false and leaves the order unchanged.
			Assert.True(scene.Queues.Move(2, c));
			Assert.False(scene.Queues.Move(3, c));
			Assert.Equal(new[] { a, b, c }, scene.Queues.ToArray());

			b.Remove();
			Assert.Equal(new[] { a, c }, scene.Queues.ToArray());
			// Remove takes B out of its collection and disposes it.
			Assert.True(b.IsDisposed);
			// Lookup by name ignores case: "c" finds C, while the removed B is no longer found.
			Assert.Same(c, scene.Queues.GetByArenaName<Queue>("c"));
			Assert.Null(scene.Queues.GetByArenaName("B"));

			Entity e = scene.Entities.Add("Part", null);
			e.SimIndex = 7;
			Assert.Same(e, scene.Entities.GetByName("part"));
			Assert.Same(e, scene.Entities.GetBySimIndex(7));
		}

		[Fact]
		public void NetworksAndRoutes()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Station from = scene.Stations.Add(); from.Name = "Dock";
			Station to = scene.Stations.Add(); to.Name = "Exit";
			Route route = scene.Routes.Add();
			route.FromLocation = from;
			route.ToLocation = to;
			// Route lookup follows direction: Dock to Exit matches, but the reverse does not.
			Assert.Same(route, scene.GetRouteByLocations("Dock", "Exit"));
			Assert.Null(scene.GetRouteByLocations("Exit", "Dock"));

			Network network = scene.Networks.Add("Net");
			NetworkLink link = scene.NetworkLinks.Add("L1");
			// AddExisting links the scene's own link into the network. Removing it there only
			// detaches it, and it stays in scene.NetworkLinks under the same ID.
			network.NetworkLinks.AddExisting(link);
			Assert.Same(link, network.NetworkLinks[0]);
			Assert.Same(link, network.NetworkLinks[link.ID]);
			network.NetworkLinks.RemoveExisting(link);
			Assert.Equal(0, network.NetworkLinks.Count);
			Assert.Same(link, scene.NetworkLinks[link.ID]);
		}

		[Fact]
		public void CopyAndPasteThroughATransferString()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Queue queue = scene.Queues.Add();
			queue.Name = "Buffer";
			queue.Position = new Vector(1, 2, 3);

			string data = Xml(queue, 1);
			// Reading the copy back gives an object with a new ID and a name made unique ("Buffer"
			// becomes "Buffer 1"), with the position kept. Paste then adds it as the second queue.
			Queue copy = scene.Queues.RenderXferString(data, RenderType.Copy);
			scene.Queues.Paste(copy, RenderType.Copy);

			Assert.Equal(2, scene.Queues.Count);
			Assert.NotEqual(queue.ID, copy.ID);
			Assert.Equal("Buffer 1", copy.Name);
			Assert.Equal("1|2|3", copy.Position.ToString());
			// Malformed XML makes RenderXferString return null rather than throw.
			Assert.Null(scene.Queues.RenderXferString("<Queue><Name>", RenderType.Copy));
		}

		[Fact]
		public void TemplatesWithNewOrKeptIdentifiers()
		{
			Visualization viz = Visualization.CreateDocument();
			ResourceFile file = viz.Library.GraphicResources.Add("idle.3ds", ResourceType.Mesh);
			string data = ResourceTemplate.Replace("{RESFILE_ID}", file.ID);

			// With the keep flag false, each load gets new IDs for the template and its mesh, so
			// loading the same text twice yields two distinct templates. The mesh still resolves
			// to the same ResourceFile object.
			SceneNodeTemplate first = viz.Library.Templates.AddFromXmlTemplate(data, false);
			SceneNodeTemplate second = viz.Library.Templates.AddFromXmlTemplate(data, false);
			Assert.NotEqual(first.ID, second.ID);
			Assert.NotEqual("33_DEFAULT_RESOURCE", first.ID);
			Assert.Equal(SceneNodeType.Resource, first.Type);
			Assert.True(first.IsDefault);
			Assert.Equal(2, first.States.Count);
			Mesh mesh = first.States[0].Mesh;
			Assert.NotEqual("20_RES_IDLE", mesh.ID);
			Assert.Equal(90, mesh.Rotation.Z);
			Assert.Same(file, mesh.ResourceFile);

			// With the flag true the IDs from the XML are kept, and the document finds the
			// template under "33_DEFAULT_RESOURCE".
			SceneNodeTemplate kept = viz.Library.Templates.AddFromXmlTemplate(data, true);
			Assert.Equal("33_DEFAULT_RESOURCE", kept.ID);
			Assert.Same(kept, viz.GetObjectByID("33_DEFAULT_RESOURCE"));
			Assert.Null(viz.GetObjectByID("nothing"));

			Resource resource = viz.SetSceneDesignScene().Resources.Add(kept);
			Assert.Same(kept, resource.Template);
		}

		[Fact]
		public void NameUniquenessAndGeneratedNames()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Queue a = scene.Queues.Add(); a.Name = "Line 1";
			Queue b = scene.Queues.Add(); b.Name = "line 1";
			Assert.Equal("line 2", b.Name);
			Assert.False(scene.IsQueueNameUnique(b, "LINE 1"));
			Assert.True(scene.IsQueueNameUnique(a, "Line 1"));

			Route r1 = scene.Routes.Add(); r1.Name = "R";
			Route r2 = scene.Routes.Add();
			// Routes reject a duplicate name with an exception containing "Not unique" and keep
			// the old name, here null, instead of renaming.
			Exception error = Assert.Throws<Exception>(() => r2.Name = "R");
			Assert.Contains("Not unique", error.Message);
			Assert.Null(r2.Name);
		}

		[Fact]
		public void CloneCommitAndDiscard()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Queue queue = scene.Queues.Add();
			queue.Name = "Before";

			Queue clone = (Queue)queue.CreateClone();
			// The clone's ID is the original's ID plus the clone suffix. Edits to the clone stay
			// off the original until CommitClone copies them over and clears HasClone.
			Assert.Equal(queue.ID + CloneableObject._CloneIDSuffix, clone.ID);
			clone.Name = "After";
			Assert.Equal("Before", queue.Name);
			queue.CommitClone();
			Assert.Equal("After", queue.Name);
			Assert.False(queue.HasClone);

			clone = (Queue)queue.CreateClone();
			clone.Name = "Dropped";
			// DiscardClone leaves the original unchanged and disposes the clone.
			queue.DiscardClone();
			Assert.Equal("After", queue.Name);
			Assert.True(clone.IsDisposed);

			// Cloning the scene covers its collections: on commit the renamed queue and the added
			// queue both reach the original, and the added one is no longer marked as a clone.
			Scene sceneClone = (Scene)scene.CreateClone();
			Queue added = sceneClone.Queues.Add();
			added.Name = "New";
			sceneClone.Queues[0].Name = "Renamed";
			scene.CommitClone();
			Assert.Equal(2, scene.Queues.Count);
			Assert.Equal("Renamed", scene.Queues[0].Name);
			Assert.Equal("New", scene.Queues[1].Name);
			Assert.False(scene.Queues[1].IsClone);
		}

		[Fact]
		public void SearchAndSort()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			foreach (string name in new[] { "b", "C", "a" })
				scene.Queues.Add().Name = name;

			// Sorting by Name ignores case, so the ascending order is a, b, C.
			scene.Queues.SortBy("Name", Sort.Ascending);
			Assert.Equal("a,b,C", string.Join(",", Array.ConvertAll(scene.Queues.ToArray(), q => q.Name)));
			scene.Queues.SortBy("Name", Sort.Descending);
			Assert.Equal("C,b,a", string.Join(",", Array.ConvertAll(scene.Queues.ToArray(), q => q.Name)));

			Queue queue = scene.Queues[0];
			// Search tests every property value with the predicate and returns the matching
			// property info; here only Name equals "C".
			ObjectPropertyInfo[] found = queue.Search(value => "C".Equals(value), false);
			Assert.Single(found);
			Assert.Equal("Name", found[0].Property.Name);
			Assert.Empty(queue.Search(value => "zz".Equals(value), true));
		}

		[Fact]
		public void RemovalClearsReferences()
		{
			Scene scene = Visualization.CreateDocument().SetSceneDesignScene();
			Station station = scene.Stations.Add();
			station.Name = "Dock";
			Route route = scene.Routes.Add();
			route.FromLocation = station;

			Assert.True(station.IsUsed);
			// IsUsedBy lists the IDs of the objects that refer to the station.
			Assert.Equal(new[] { route.ID }, station.IsUsedBy);

			// Removing a referenced station is allowed: the route's reference is cleared and the
			// route is no longer used. A resource file in use, by contrast, refuses removal in
			// RuleTests.
			station.Remove();
			Assert.Null(route.FromLocation);
			Assert.Equal(0, scene.Stations.Count);
			Assert.False(route.IsUsed);
		}
	}
}
