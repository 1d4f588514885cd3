/*
 * Property-grid editor for a holding area. It exposes the area's name, color, placement type, line
 * position and points, and every edit is recorded with History.DoAction as a pair of do and undo
 * delegates. Each delegate looks up the live editor from a captured root path with
 * GetContextByRootPath instead of capturing this, so undo and redo act on whatever editor then
 * represents the area. An area holds either one Line point or a Points list. ItemsPlacement
 * switches between the two, keeping the old layout (an XML Snapshot string or a line position) for
 * undo, and EnableLineProperties shows only the grid property that applies. Element actions move
 * or rotate scene elements by ID, and ID 0 shifts the area's own origin.
 */
namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing.Design;
	using System.Text;
	using System.Xml;

	using ELDENIA.Arena.UI.Visualization;
	using ELDENIA.Arena.UI.Services.Visualization;
	using ELDENIA.Arena.Logic;
	using ELDENIA.ADK.UI;
	using ELDENIA.ADK.UI.ToolWindows;
	using ELDENIA.ADK.UI.BusinessClasses;
	using ELDENIA.Arena3D.Design;

	[PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWHoldingArea")]
	public class PGWHoldingArea: PGWEditorBase, IPGWPointCollectionOwner, ISnapshotState
	{
		#region Constructors

		public PGWHoldingArea(BCHoldingArea bcObj, Boolean readOnly) : base(bcObj, readOnly)
		{
			// Rotation is never shown; Line and Points visibility then follows whether the area
			// currently has a line point.
			this.PropertyDescriptors["Rotation"].HideFlag = true;
			EnableLineProperties(Data.Line != null);
		}

		#endregion

		#region Properties definition and proceeding

		[Browsable(false)]
		public HoldingArea Data
		{
			// The cast assumes the business object wraps a HoldingArea.
			get { return (HoldingArea)m_BCBaseObject.UnderlyingData; }
		}

		/// <summary>
		/// Exactly one of Line and Points is visible: true shows Line and hides Points, false does
		/// the opposite.
		/// </summary>
		private void EnableLineProperties(Boolean value)
		{
			this.PropertyDescriptors[PROPERTY_LINE].HideFlag = !value;
			this.PropertyDescriptors[PROPERTY_POINTS].HideFlag = value;
		}

		/// <summary>
		/// Only changes to the Points descriptor are forwarded, as a notification by name; all
		/// other descriptors raise nothing here.
		/// </summary>
		protected override void OnPropertyChanged(PropertyDescriptor propertyDescriptor, PropertyDescriptor parentPropertyDescriptor)
		{
			if (propertyDescriptor != null)
			{
				if (propertyDescriptor.Name == PROPERTY_POINTS)
				{
					OnPropertyChanged(PROPERTY_POINTS);
				}
			}
		}
		#endregion

		#region Element actions

		/// <summary>
		/// With a line point, any nonzero ID resolves to that line (e.g. ID 7 returns Line) and ID
		/// 0 returns null. Without one, the elements are searched by Index, and null is returned
		/// when none matches.
		/// </summary>
		protected static ISceneElement GetElementByID(HoldingArea omHoldingArea, int elementID)
		{
			if (omHoldingArea.Line != null)
			{
				if (elementID != 0)
				{
					return omHoldingArea.Line;
				}
			}
			else
			{
				foreach (ISceneElement omElm in omHoldingArea.ToArray())
				{
					if (omElm.Index == elementID)
					{
						return omElm;
					}
				}
			}
			return null;
		}

		public const String PROPERTY_POINTS = "Points";
		public const String PROPERTY_COLOR = "Color";
		public const String PROPERTY_LINE = "Line";
		public const String PROPERTY_TYPE = "ItemsPlacement";
		public const String PROPERTY_ELEMENT_POSITION = "ELEMENT_POSITION";
		/// <summary>
		/// A history entry is recorded only when oldPosition differs from Vector.Empty, so an ID
		/// that resolves to no element records nothing. For ID 0 the undo value is derived from
		/// newPosition by the subtraction below and is later passed to ChangeZeroElementPosition as
		/// an offset.
		/// </summary>
		public Boolean ActionElementPosition(Int32 elementID, Vector newPosition)
		{
			ISceneElement omElm;
			Vector oldPosition = Vector.Empty;
			if (elementID != 0)
			{
				omElm = GetElementByID(Data, elementID);
				if (omElm != null)
				{
					oldPosition = omElm.Position.Clone();
				}
			}
			else
			{
				oldPosition -= newPosition;
			}
			if (oldPosition != Vector.Empty)
			{
				// The root path is captured instead of this so that the delegates find the current
				// editor when they run.
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							if (elementID != 0)
							{
								ISceneElement omSceneElement = GetElementByID(omHoldingArea, elementID);
								if (omSceneElement != null)
								{
									omSceneElement.Position = newPosition.Clone();
									ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
									return true;
								}
							}
							else
							{
								// ID 0 treats the value as an offset for the area's origin rather
								// than as an element position.
								ia.ChangeZeroElementPosition(omHoldingArea, newPosition);
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
								return true;
							}
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							if (elementID != 0)
							{
								ISceneElement omSceneElement = GetElementByID(omHoldingArea, elementID);
								if (omSceneElement != null)
								{
									omSceneElement.Position = oldPosition.Clone();
									ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
									return true;
								}
							}
							else
							{
								ia.ChangeZeroElementPosition(omHoldingArea, oldPosition);
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
								return true;
							}
						}
						return false;
					}
				);
			}
			return false;
		}
		public const String PROPERTY_ELEMENT_ROTATION = "ELEMENT_ROTATION";
		public Boolean ActionElementRotation(Int32 elementID, Vector newRotation)
		{
			// Only an ID that resolves now gets a history entry; its current rotation becomes the
			// undo value.
			ISceneElement omElm = GetElementByID(Data, elementID);
			if (omElm != null)
			{
				Vector oldRotation = omElm.Rotation.Clone();
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							ISceneElement omSceneElement = GetElementByID(omHoldingArea, elementID);
							if (omSceneElement != null)
							{
								omSceneElement.Rotation = newRotation.Clone();
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_ROTATION));
								return true;
							}
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							ISceneElement omSceneElement = GetElementByID(omHoldingArea, elementID);
							if (omSceneElement != null)
							{
								omSceneElement.Rotation = oldRotation.Clone();
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_ROTATION));
								return true;
							}
						}
						return false;
					}
				);
			}
			return false;
		}
		/// <summary>
		/// Changes only the Z rotation. elementIDs and newRot are parallel, and newRot needs at
		/// least elementIDs.Length entries. IDs that do not resolve are overwritten with -1 in the
		/// caller's own array and skipped on do and undo; e.g. {3, 9} with 9 missing becomes {3,
		/// -1}. A history entry is recorded even when no ID resolves.
		/// </summary>
		public Boolean ActionElementsRotation(Int32[] elementIDs, Double[] newRot)
		{
			ISceneElement omElm;

			Int32 cnt = elementIDs.Length;
			Double[] oldRot = new Double[cnt];
			for (Int32 j = 0; j < cnt; j++)
			{
				omElm = GetElementByID(Data, elementIDs[j]);
				if (omElm != null)
				{
					oldRot[j] = omElm.Rotation.Z;
				}
				else
				{
					elementIDs[j] = -1;
				}
			}

			ActionHistoryPath path = GetRootPath();
			History.DoAction(
				delegate(ActionState s)
				{
					Int32 id;
					PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
					if (ia != null)
					{
						HoldingArea omHoldingArea = ia.Data;
						for (Int32 i = 0; i < cnt; i++)
						{
							id = elementIDs[i];
							if (id > -1)
							{
								omElm = GetElementByID(omHoldingArea, elementIDs[i]);
								if (omElm != null)
								{
									omElm.Rotation.Z = newRot[i];
								}
							}
						}
						// One notification is raised after all elements are updated, not one per
						// element.
						ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_ROTATION));
						return true;
					}
					return false;
				},
				delegate(ActionState s)
				{
					Int32 id;
					PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
					if (ia != null)
					{
						HoldingArea omHoldingArea = ia.Data;
						for (Int32 i = 0; i < cnt; i++)
						{
							id = elementIDs[i];
							if (id > -1)
							{
								omElm = GetElementByID(omHoldingArea, id);
								if (omElm != null)
								{
									omElm.Rotation.Z = oldRot[i];
								}
							}
						}
						ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_ROTATION));
						return true;
					}
					return false;
				}
			);
			return false;
		}

		/// <summary>
		/// Moves the area by offset and subtracts the same offset from the line point, or from
		/// points 1 to Count-1, so those children keep their absolute place while point 0 moves
		/// with the area. Example: area (10,0,0), offset (5,0,0) and line (20,0,0) become area
		/// (15,0,0) and line (15,0,0), and their sum stays (30,0,0).
		/// </summary>
		protected void ChangeZeroElementPosition(HoldingArea omHoldingArea, Vector offset)
		{
			omHoldingArea.Position += offset;
			if (omHoldingArea.Line != null)
			{
				Point omPoint = omHoldingArea.Line;
				omPoint.Position -= offset;
			}
			else
			{
				for (Int32 i = 1; i < omHoldingArea.Points.Count; i++)
				{
					Point omPoint = omHoldingArea.Points[i];
					omPoint.Position -= offset;
				}
			}
		}

		[Category("Basic")]
		public override String Name
		{
			get
			{
				return SceneNodeData.Name;
			}
			set
			{
				// Blank or whitespace names are dropped without a history entry.
				if (String.IsNullOrWhiteSpace(value))
				{
					return;
				}
				String oldVal = this.Name;
				// GetUniqueName may change the requested name; undo restores the name read before
				// the edit.
				String newName = GetUniqueName(value);
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							omHoldingArea.Name = newName;
							// ReloadTreeView lets tree views showing this area pick up the new
							// name.
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NAME, ModificationType.ReloadTreeView));
							ia.OnNameChanged();
							return true;
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							omHoldingArea.Name = oldVal;
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NAME, ModificationType.ReloadTreeView));
							ia.OnNameChanged(); 
							return true;
						}
						return false;
					}
				);
			}
		}

		[Category("Basic")]
		public HoldingAreaItemsPositionType ItemsPlacement
		{
			get
			{
				// The placement type is not stored: it is derived from whether a line point
				// exists.
				if (Data.Line != null)
				{
					return HoldingAreaItemsPositionType.Line;
				}
				else
				{
					return HoldingAreaItemsPositionType.Point;
				}
			}
			set
			{
				HoldingAreaItemsPositionType oldVal = ItemsPlacement;

				// The undo data is captured before the switch: in Point mode an XML snapshot of
				// all points, in Line mode the line's position as a string.
				String oldPositions = null;
				switch (oldVal)
				{
					case HoldingAreaItemsPositionType.Point:
						oldPositions = Snapshot.ToString();
						break;
					case HoldingAreaItemsPositionType.Line:
						oldPositions = Data.Line.Position.ToString();
						break;
				}
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							SetItemsPositionType(omHoldingArea, value);
							ia.EnableLineProperties(value == HoldingAreaItemsPositionType.Line);
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TYPE));
							return true;
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							// Undo first rebuilds the default layout of the old type, then
							// overwrites it with the saved positions.
							SetItemsPositionType(omHoldingArea, oldVal);
							switch (oldVal)
							{
								case HoldingAreaItemsPositionType.Point:
									try
									{
										// Suppresses the Points notification from the Snapshot
										// setter, since a Placement notification follows; finally
										// restores the flag even if an exception escapes.
										ia.callOnPropertyChangedFromSnapshotSet = false;
										ia.Snapshot = oldPositions;
									}
									finally
									{
										ia.callOnPropertyChangedFromSnapshotSet = true;
									}
									break;
								case HoldingAreaItemsPositionType.Line:
									Vector omPos = Vector.Empty;
									omPos.FromString(oldPositions);
									omHoldingArea.Line.Position = omPos;
									break;
							}
							ia.EnableLineProperties(oldVal == HoldingAreaItemsPositionType.Line);
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TYPE));
							return true;
						}
						return false;
					}
				);
			}
		}

		/// <summary>
		/// Point mode clears the points and adds two with index 0. The second is placed at the old
		/// line position, or at -50 times ApplicationMeshesScale on X when there was no line, and
		/// then the line is removed. Line mode creates the line point and places it at the last
		/// point's position when there are at least two points (with three points, Points[2]),
		/// otherwise at the same default, and then clears the points.
		/// </summary>
		protected static void SetItemsPositionType(HoldingArea omHoldingArea, HoldingAreaItemsPositionType type)
		{
			switch (type)
			{
				case HoldingAreaItemsPositionType.Point:
					if (omHoldingArea.Points.Count > 0)
					{
						omHoldingArea.Points.Clear();
					}
					Point point = omHoldingArea.Points.Add(0);
					point = omHoldingArea.Points.Add(0);

					if (omHoldingArea.Line == null)
					{
						point.Position.Set(-50d * GraphicResourceProvider.ApplicationMeshesScale, 0, 0);
					}
					else
					{
						point.Position = omHoldingArea.Line.Position.Clone();
					}
					if (omHoldingArea.Line != null)
					{
						omHoldingArea.Line.Remove();
					}
					break;
				case HoldingAreaItemsPositionType.Line:
					omHoldingArea.SetLinePoint(0);
					if (omHoldingArea.Points.Count > 1)
					{
						omHoldingArea.Line.Position = omHoldingArea.Points[omHoldingArea.Points.Count - 1].Position.Clone();
					}
					else
					{
						omHoldingArea.Line.Position.Set(-50d * GraphicResourceProvider.ApplicationMeshesScale, 0, 0);
					}
					omHoldingArea.Points.Clear();
					break;
			}
		}
		[Category("Layout")]
		public System.Drawing.Color Color
		{
			get
			{
				// The color is stored as an ARGB integer and converted with FromArgb and ToArgb.
				return System.Drawing.Color.FromArgb(Data.Color);
			}
			set
			{
				Int32 oldVal = Data.Color;
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							omHoldingArea.Color = value.ToArgb();
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_COLOR));
							return true;
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							omHoldingArea.Color = oldVal;
							ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_COLOR));
							return true;
						}
						return false;
					}
				);
			}
		}

		[Category("Layout")]
		[Editor(typeof(PointsCollectionEditor), typeof(UITypeEditor))]
		public HoldingAreaPointsList Points
		{
			get
			{
				// Each get returns a new wrapper, but every wrapper reads the area's live points.
				return new HoldingAreaPointsList(Data);
			}
		}

		[Category("Layout")]
		public Vector Line
		{
			// Display coordinates are the conversion rate times (line local position + area
			// position + the owning Resource's position when the owner is a Resource). Example:
			// rate 2, line (1,0,0), area (3,0,0), no resource gives (8,0,0). The result is null
			// when there is no line.
			get
			{
				if (Data.Line != null)
				{
					if (Data.Owner is Resource)
					{
						return GraphicResourceProvider.DisplayUnitConversionRate * (Data.Line.Position + Data.Position + ((Resource)Data.Owner).Position);
					}
					return GraphicResourceProvider.DisplayUnitConversionRate * (Data.Line.Position + Data.Position);
				}
				return null;
			}
			set
			{
				// The undo value is the line's local model position from before the edit.
				Vector oldVal = Data.Line.Position;
				ActionHistoryPath path = GetRootPath();
				History.DoAction(
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							if (omHoldingArea.Line != null)
							{
								// When IgnoreDisplayUnitConversionRate is true the value is not
								// assigned, and only the Line notification is raised.
								if (!this.IgnoreDisplayUnitConversionRate)
								{
									if (omHoldingArea.Owner is Resource)
									{
										omHoldingArea.Line.Position = value - GraphicResourceProvider.DisplayUnitConversionRate * (omHoldingArea.Position + ((Resource)omHoldingArea.Owner).Position);
									}
									else
									{
										// Example: rate 2, value (8,0,0), area (3,0,0) gives (8 -
										// 6) / 2 = (1,0,0) in local units.
										omHoldingArea.Line.Position = value - GraphicResourceProvider.DisplayUnitConversionRate * omHoldingArea.Position;
									}
									Point omPoint = omHoldingArea.Line;
									// This reverses the getter: scaled parent offsets are subtracted and
									// the result is divided by the conversion rate to get local
									// model units.
									omPoint.Position = omPoint.Position / GraphicResourceProvider.DisplayUnitConversionRate;
								}
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE));
								return true;
							}
						}
						return false;
					},
					delegate(ActionState s)
					{
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(path);
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							if (omHoldingArea.Line != null && oldVal != null)
							{
								// Undo assigns the stored local position directly, so no unit
								// conversion is needed.
								omHoldingArea.Line.Position = oldVal;
								ia.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE));
								return true;
							}
						}
						return false;
					}
				);
			}
		}

		#endregion

		[Browsable(false)]
		public Object Snapshot
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				XmlTextWriter w = new XmlTextWriter(new System.IO.StringWriter(sb));
				w.WriteStartElement(ELEMENT_POINTS);
				w.WriteElementString(ELEMENT_PATH, GetRootPath().ToString());

				foreach (Point omPoint in Data.Points)
				{
					w.WriteStartElement(ELEMENT_POINT);
					w.WriteElementString(ELEMENT_INDEX, omPoint.Index.ToString());
					w.WriteElementString(ELEMENT_POSITION, omPoint.Position.ToString());
					w.WriteElementString(ELEMENT_ROTATION, omPoint.Rotation.ToString());
					w.WriteEndElement();
				}
				w.WriteEndElement();
				w.Close();
				return sb.ToString();
			}
			set
			{
				// Non-string or empty values are ignored. Elements must appear in the order the
				// getter writes them, because ReadElementString reads them in sequence.
				String data = value as String;
				if (!String.IsNullOrEmpty(data))
				{
					try
					{
						XmlTextReader r = new XmlTextReader(new System.IO.StringReader(data));
						// DTD processing is prohibited, so input containing a DTD fails to parse.
						r.DtdProcessing = DtdProcessing.Prohibit;
						r.ReadStartElement(ELEMENT_POINTS);
						String elementPath = r.ReadElementString(ELEMENT_PATH);
						PGWHoldingArea ia = (PGWHoldingArea)GetContextByRootPath(ActionHistoryPath.FromString(elementPath));
						if (ia != null)
						{
							HoldingArea omHoldingArea = ia.Data;
							// Points are cleared before parsing; any later exception is caught by
							// the empty catch, leaving only the points added before it.
							omHoldingArea.Points.Clear();
							while (r.IsStartElement(ELEMENT_POINT))
							{
								// Steps into the Point element so its children can be read.
								r.Read();
								Int32 index = Int32.Parse(r.ReadElementString(ELEMENT_INDEX));
								Vector newPosition = Vector.Empty;
								newPosition.FromString(r.ReadElementString(ELEMENT_POSITION));
								Vector newRotation = Vector.Empty;
								newRotation.FromString(r.ReadElementString(ELEMENT_ROTATION));
								r.ReadEndElement();

								Point point = omHoldingArea.Points.Add(index);
								point.Position = newPosition;
								point.Rotation = newRotation;
							}
							r.ReadEndElement();
							r.Close();
							// The flag is read on the editor resolved from the path, which is the
							// one ItemsPlacement's undo sets.
							if (ia.callOnPropertyChangedFromSnapshotSet)
							{
								ia.OnPropertyChanged(PROPERTY_POINTS);
							}
						}
					}
					catch
					{
					}
				}
			}
		}
		/// <summary>
		/// ItemsPlacement's undo clears this flag while restoring a snapshot, so the Snapshot
		/// setter raises no Points notification of its own.
		/// </summary>
		protected Boolean callOnPropertyChangedFromSnapshotSet = true;
		#region Processing of children elements' creation

		public Point AddPoint()
		{
			Point omPoint = Data.Points.Add(0);
			if (Data.Points.Count > 0)
			{
				omPoint.Position = Data.Points[Data.Points.Count - 1].Position.Clone();
				omPoint.Position.X += 20;
			}
			omPoint.Position.Set(50, 0, 0);
			return omPoint;
		}
		#endregion

		#region Points update notification

		/// <summary>
		/// Element names shared by the Snapshot getter and setter; snapshot strings already held by
		/// undo delegates depend on them.
		/// </summary>
		private const String ELEMENT_PATH = "Path";
		private const String ELEMENT_POINTS = "Points";
		private const String ELEMENT_POINT = "Point";
		private const String ELEMENT_INDEX = "Index";
		private const String ELEMENT_POSITION = "Position";
		private const String ELEMENT_ROTATION = "Rotation";


		/// <summary>
		/// Raises a Points notification whose property name is the string form of a descriptor
		/// carrying the changed IDs.
		/// </summary>
		public void PointsUpdated(string[] IDs)
		{
			StructurePropertyChangeDescriptor descriptor = new StructurePropertyChangeDescriptor(PROPERTY_POINTS, IDs);
			OnPropertyChanged(descriptor.ToString());
		}


		#endregion
	}
}
