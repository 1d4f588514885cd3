/*
 * Removes an entity from the runtime's entity table on Do. It keeps the entity object, a clone of
 * its move info and its last container, so that Undo can re-add the same object under the same
 * key.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class DisposeEvent : EntityEvent
    {
        #region Constants

        public const int Type = 20;

        #endregion

        #region Members
        MoveInfo _oldMoveInfo;
        IAnimationContainer _oldContainer;
        Entity _oldEntity;
        #endregion

        #region Constructors

        public DisposeEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        public DisposeEvent(int entity) : base(entity) { }

        #endregion

        #region Properties

        public override string Name
        {
            get { return "DisposeEntity"; }
        }

        #endregion

        #region Methods
        protected override bool Do(IRuntime rt)
        {
            // Do returns false if the entity is not in the table.
            if (rt.State.Entities.ContainsKey(Entity))
            {
                Entity entity = rt.State.Entities[Entity];
                _oldEntity = entity;
                // The move info is cloned before it is reset, so Undo restores the motion the
                // entity had before disposal.
                _oldMoveInfo = entity.CloneMoveInfo();
                entity.ResetMoveInfo();
                _oldContainer = entity.LastContainer;
                entity.RemoveContainer(entity.LastContainer);
                rt.State.Entities.Remove(Entity);
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Undo acts only when the key is free again and Do stored an entity. For example, a
            // second Undo, or an Undo after a failed Do, returns false.
            if (!rt.State.Entities.ContainsKey(Entity) && _oldEntity != null)
            {
                Entity entity = _oldEntity;
                rt.State.Entities.Add(Entity, entity);
                // The container is re-added at position -1, the same argument the other events use
                // when restoring a container, and then the saved move info is applied.
                entity.AddContainer(_oldContainer, -1);
                entity.SetMoveInfo(_oldMoveInfo);
                return true;
            }
            return false;
        }
        #endregion
    }
}
