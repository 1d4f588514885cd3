// Stand-in for the 3D engine control library: the event arguments of the control's Fire* events and
// the immediate-info payloads shown while the user drags, rotates or scales.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    public class VectorPropertyEventArgs : EventArgs
    {
        public int NodeID;
        public Vector Vector;
        public VectorPropertyEventArgs(int nodeID, Vector vector) { NodeID = nodeID; Vector = vector; }
    }

    public class ScalarPropertyEventArgs : EventArgs
    {
        public int NodeID;
        public double Property;
        public ScalarPropertyEventArgs(int nodeID, double property) { NodeID = nodeID; Property = property; }
    }

    public class SelectionChangeEventArgs : EventArgs
    {
        public int NodeID;
        public bool SelectionState;
        public SelectionChangeEventArgs(int nodeID, bool selectionState) { NodeID = nodeID; SelectionState = selectionState; }
    }

    public class TrackPointClickedEventArgs : EventArgs
    {
        public int NodeID;
        public int x;
        public int y;
        public TrackPointClickedEventArgs(int nodeID, int x, int y) { NodeID = nodeID; this.x = x; this.y = y; }
    }

    public class NodeDoubleClickedArgs : EventArgs
    {
        public int NodeID;
        public NodeDoubleClickedArgs(int nodeID) { NodeID = nodeID; }
    }

    public class NodeItemsEventArgs : EventArgs
    {
        public int nodeID;
        public Action action;
        public List<MNodeItemInfo> ItemsChangesList;
        public NodeItemsEventArgs(int nodeID, Action action, List<MNodeItemInfo> items) { this.nodeID = nodeID; this.action = action; ItemsChangesList = items; }
    }

    public class IrrlichtModeEventArgs : EventArgs
    {
        public IrrlichtMode Mode;
        public IrrlichtModeEventArgs(IrrlichtMode mode) { Mode = mode; }
    }

    public class WalkthroughEventArgs : EventArgs
    {
        public bool on;
        public WalkthroughEventArgs(bool on) { this.on = on; }
    }

    public class KeyPressEventArgs : EventArgs
    {
        public Keys Key;
        public KeyPressEventArgs(Keys key) { Key = key; }
    }

    public class ImmediateInfoEventArgs : EventArgs
    {
        public CImmediateInfo Info;
        public ImmediateInfoEventArgs(CImmediateInfo info) { Info = info; }
    }

    /// <summary>Base of the immediate-info payloads.</summary>
    public class CImmediateInfo
    {
        public bool IsChanging;
    }

    public class CImmediateMoveParam
    {
        public int nodeID;
        public Vector position;
    }

    public class CImmediateMoveInfo : CImmediateInfo
    {
        public bool frozen;
        public List<CImmediateMoveParam> @params = new List<CImmediateMoveParam>();
    }

    public class CImmediateRotationAngle : CImmediateInfo
    {
        public double Angle;
    }

    public class CImmediateScale : CImmediateInfo
    {
        public double Scale;
    }

    public class CImmediateMousePos : CImmediateInfo
    {
        public Vector Pos;
    }

    public class CImmediateSplitterPercentage : CImmediateInfo
    {
        public double SplitterPercentage;
    }
}
