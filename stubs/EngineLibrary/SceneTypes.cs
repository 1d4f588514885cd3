// Stand-in for the 3D engine control library: the data records that commands carry into the scene
// (node structure and its parts, visibility, positions, relations, view rectangles).
using System.Collections.Generic;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    /// <summary>A view's place in the control, as fractions (0..1) of its width and height.</summary>
    public class CFractionRectangle
    {
        public double left;
        public double top;
        public double right;
        public double bottom;
    }

    /// <summary>Visibility of one part (mesh, bitmap, line ...) of a node.</summary>
    public class CNodeItemVisibility
    {
        public int partIndex;
        public EDT_GO_TYPE typeOfPart;
        public bool visible;
    }

    /// <summary>A vector (position, rotation or scale) for one part of a node.</summary>
    public class CNodeItemVector
    {
        public int partIndex;
        public EDT_GO_TYPE typeOfPart;
        public Vector vector;
    }

    /// <summary>Size of one bitmap of a node.</summary>
    public class CBitmapSize
    {
        public int bitmapIndex;
        public double width;
        public double height;
    }

    /// <summary>Allows or forbids an editing action on one part of a node.</summary>
    public class CItemSetAction
    {
        public EDT_GO_TYPE itemType;
        public int itemIndex;
        public EActionType actionType;
        public bool allowAction;
    }

    /// <summary>A part of a node named by its index and kind.</summary>
    public struct StructSceneNodeItem
    {
        public int index;
        public EDT_GO_TYPE nodeItemType;

        public StructSceneNodeItem(int index, EDT_GO_TYPE nodeItemType)
        {
            this.index = index;
            this.nodeItemType = nodeItemType;
        }
    }

    /// <summary>The parts a node is built of.</summary>
    public class CNodeStructure
    {
        public List<CMesh> Meshes = new List<CMesh>();
        public List<CBitmap> Bitmaps = new List<CBitmap>();
        public List<CLine> Lines = new List<CLine>();
        public List<CLabel> Labels = new List<CLabel>();
        public List<CPolygon> Polygons = new List<CPolygon>();
        public List<CStreamObject> StreamObjects = new List<CStreamObject>();
    }

    public class CMesh
    {
        public int itemID;
        public int LayerID;
        public bool visible = true;
        public string FileName;
        public Vector Position = new Vector();
        public Vector Rotation = new Vector();
        public Vector Scale = new Vector(1, 1, 1);
        public Color Color;
        public bool IsIgnoredInBb;
    }

    public class CBitmap
    {
        public int itemID;
        public int LayerID;
        public bool visible = true;
        public string FileName;
        public Vector Position = new Vector();
        public double Width;
        public double Height;
    }

    public class CLine
    {
        public int itemID;
        public int LayerID;
        public bool visible = true;
        public Vector Start = new Vector();
        public Vector End = new Vector();
        public Color LineColor;
    }

    public class CLabel
    {
        public int itemID;
        public int LayerID;
        public bool visible = true;
        public string Text;
        public Vector Position = new Vector();
    }

    public class CPolygon
    {
        public int itemID;
        public int LayerID;
        public bool visible = true;
        public string FileName;
        public bool Transparent;
        public Vector Position = new Vector();
        public List<CPolygonPoint> PolygonPoints = new List<CPolygonPoint>();
    }

    public class CPolygonPoint
    {
        public Vector Position;
        public Vector TCoord;
    }

    /// <summary>A link from one part of a node to a part of another (or the same) node.</summary>
    public class CRelation
    {
        public int Address_Node_ID;
        public EDT_GO_TYPE Address_Element_Type;
        public int Address_Element_ID;
        public int Rel_Node_ID;
        public EDT_GO_TYPE Rel_Element_Type;
        public int Rel_Element_ID;
        public int Rel_isStartPoint;
        public bool Rel_isArrow;
    }

    public class CNodeRelations
    {
        public List<CRelation> Relations = new List<CRelation>();
    }

    /// <summary>A part of a node that the user changed (events).</summary>
    public class MNodeItemInfo
    {
        public int NodeIndex;
        public EDT_GO_TYPE ItemType;
        public int ItemIndex;
        public bool IsStartPoint;
        public Vector ItemVector;
    }
}
