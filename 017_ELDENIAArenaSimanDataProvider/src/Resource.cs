/*
 * Models a simulation resource for animation. It owns one holding area for seized entities and
 * exposes it both as Seize and through IHoldingAreaProvider. It also tracks a current state chosen
 * from a table keyed by state index. The constructor fills the table with six built-in states and
 * then adds the item's custom states, so a custom state whose index matches a built-in one makes
 * SortedList.Add throw ArgumentException. Setting State raises an animation change notification
 * that carries the previous state.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class Resource : Animation, IHoldingAreaProvider
    {
        private HoldingArea _seizeArea;
        private string _name;
        private SortedList<int, ResourceState> _availableStates;
        private ResourceState _state = ResourceState.Undefined;

        public Resource(ResourceTableItem item)
        {
            _seizeArea = new HoldingArea(this);
            _name = item.Name;
            _availableStates = new SortedList<int, ResourceState>();
            FillAutoStates();
            // A null or empty custom state list leaves only the six built-in states.
            if (item.CustomStates != null && item.CustomStates.Count > 0)
            {
                foreach (ResourceState state in item.CustomStates)
                {
                    _availableStates.Add(state.Index, state);
                }
            }
        }

        private void FillAutoStates()
        {
            _availableStates.Add(ResourceState.Undefined.Index, ResourceState.Undefined);
            _availableStates.Add(ResourceState.Idle.Index, ResourceState.Idle);
            _availableStates.Add(ResourceState.Busy.Index, ResourceState.Busy);
            _availableStates.Add(ResourceState.Inactive.Index, ResourceState.Inactive);
            _availableStates.Add(ResourceState.Failed.Index, ResourceState.Failed);
            _availableStates.Add(ResourceState.Active.Index, ResourceState.Active);
        }
        
        public string Name
        {
            get { return _name; }
        }

        public ResourceState State
        {
            get
            {
                return _state;
            }
            set
            {
                // The old value is captured before assignment so listeners receive it; the
                // notification fires even when the new state equals the old one.
                object oldValue = _state;
                _state = value;
                OnObjectChanged(AnimationObjectChangedArgs.ObjectChangedFlags.StatusChanged, oldValue);
            }
        }

        /// <summary>
        /// An index missing from the table throws KeyNotFoundException, and the state stays
        /// unchanged.
        /// </summary>
        public void SetStateByIndex(int stateId)
        {
            State = _availableStates[stateId];
        }

        public SortedList<int, ResourceState> AvailableStates
        {
            get { return _availableStates; }
        }

        public HoldingArea Seize
        {
            get { return _seizeArea; }
        }

        HoldingArea IHoldingAreaProvider.HoldingArea
        {
            get { return _seizeArea; }
        }
    }
}
