/*
 * Holds plain row types for the lookup tables, with public mutable fields that are filled in
 * elsewhere. ResourceState adds fixed predefined states. StatusExprTableKey gives value equality
 * so that an ObjId and Index pair can serve as a dictionary key.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    #region Data Table Items
    public class PictureTableItem
    {
        public string Name;
    }

    public class StationTableItem
    {
        public string Name;
    }

    public class ResourceTableItem
    {
        public int NumStates;
        public string Name;
        /// <summary>
        /// NumStates is stored separately and is never checked against the length of this list.
        /// </summary>
        public List<ResourceState> CustomStates;
    }

    public class ResourceState
    {
        public int Index;
        public string Name;

        /// <summary>
        /// Only the predefined static states use this constructor. The public parameterless one
        /// leaves Index at 0 and Name null.
        /// </summary>
        private ResourceState(int index, string name)
        {
            this.Index = index;
            this.Name = name;
        }

        public ResourceState()
        {
        }

        /// <summary>
        /// The predefined indices run from 0 down to -5. Equals is not overridden, so comparing a
        /// state against these fields checks reference identity, not Index.
        /// </summary>
        public static readonly ResourceState Undefined = new ResourceState(0, "Undefined");
        public static readonly ResourceState Idle = new ResourceState(-1, "Idle");
        public static readonly ResourceState Busy = new ResourceState(-2, "Busy");
        public static readonly ResourceState Inactive = new ResourceState(-3, "Inactive");
        public static readonly ResourceState Failed = new ResourceState(-4, "Failed");
        public static readonly ResourceState Active = new ResourceState(-5, "Active");
    }

    public class NetworkLinkTableItem
    {
        public int BegIntx;
        public int EndIntx;
        public string Name;
    }

    public class SegmentSetTableItem
    {
        public int NumSegments;
        /// <summary>
        /// Stored as an int. SegmentSet treats any nonzero value as cyclic.
        /// </summary>
        public int Cyclic;
        public string Name;
        /// <summary>
        /// SegmentSet numbers these links from 1 in list order.
        /// </summary>
        public List<SegmentLinkItem> Segments;
    }

    public class SegmentLinkItem
    {
        public int BegStation;
        public int EndStation;
        public int Length;
    }

    public class NetworkTableItem
    {
        public int NumLinkTuples;
        public string Name;
        public List<NetworkLinkTuple> LinkTuples;
    }

    public class NetworkLinkTuple
    {
        public int FirstLinkNum;
        public int LastLinkNum;
    }

    /// <summary>
    /// This type is a struct, unlike the other rows, so assigning it copies it.
    /// </summary>
    public struct ConveyorTableItem
    {
        /// <summary>
        /// Used as a key into the segment-set dictionary that Conveyor receives. A missing key
        /// throws KeyNotFoundException.
        /// </summary>
        public int SegmentSetNum;
        public string Name;
    }

    public class DistanceSetTableItem
    {
        public int NumDistances;
        public string Name;
        public List<DistanceSetStationInfo> Distances;
    }

    public class DistanceSetStationInfo
    {
        public int BegStation;
        public int EndStation;
        public int Length;
    }

    public class TransporterTableItem
    {
        public int MapType;
        public int MapId;
        public int NumUnits;
        public string Name;
    }

    public class StatusExprTableKey
    {
        public StatusExprTableKey(int objId, int index)
        {
            this.ObjId = objId;
            this.Index = index;
        }

        public int ObjId;
        public int Index;

        /// <summary>
        /// Another key is equal when both ObjId and Index match. Any other object falls back to
        /// object.Equals, which is reference equality, so the result is false.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj is StatusExprTableKey)
            {
                StatusExprTableKey k2 = (StatusExprTableKey)obj;
                return (this.ObjId == k2.ObjId && this.Index == k2.Index);
            }
            else
                return base.Equals(obj);
        }

        /// <summary>
        /// Multiplies ObjId by 65535 and adds Index, for example (2, 3) gives 131073. Equal keys
        /// give equal hashes, but distinct keys can collide: (0, 65535) and (1, 0) both give 65535.
        /// Large ObjId values can overflow the arithmetic.
        /// </summary>
        public override int GetHashCode()
        {
            return (ushort.MaxValue * this.ObjId + this.Index);
        }
    }

    public class StatusExprTableItem
    {
        public string Name;
        public string Expression;
    }

    public class EntityTypeTableItem
    {
        public string Name;
    }
    #endregion
}
