using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.Logic.Helpers;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.DataStore.Common.Interop;
using ELDENIA.DataStore.Engine;
using VDCListProcessLink = ELDENIA.Arena3D.Design.VDCListProcessLink;
using Resource = ELDENIA.Arena3D.Design.Resource;
using Entity = ELDENIA.Arena3D.Design.Entity;
using Animation = ELDENIA.Arena.SimanDataProvider.Animation;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// A base class for all functional elements.
	/// </summary>
	public abstract class BCSimulationObjectBase : BCSceneObjectBase
	{
		#region Fields

		/// <summary>
		/// Link to the simulation animation object
		/// </summary>
		protected Animation m_animation;

		#endregion

		#region Constructor

		protected BCSimulationObjectBase(SceneNode obj) : this(new DataMemberInfo(obj))
		{
		}

		/// <summary>
		/// Default conctructor with the BC data
		/// </summary>
		/// <param name="data"></param>
		protected BCSimulationObjectBase(DataMemberInfo data) : base(data)
		{
		}

		#endregion

		#region Methods

		/// <summary>
		/// Static method that creates a BC representing a simulation resource (i.e. Server or Queue)
		/// </summary>
		/// <param name="simObjType"></param>
		/// <param name="state"></param>
		/// <param name="obj"></param>
		/// <returns></returns>
		public static BCSimulationObjectBase Create(Type simObjType, RuntimeState state, Resource obj)
		{
			// Returns null when no runtime resource has the same name; only the first match by
			// name is wrapped.
			BCSimulationObjectBase newObj = null;
			foreach (KeyValuePair<int, Arena.SimanDataProvider.Resource> res in state.Resources)
			{
				if (res.Value.Name == obj.Name)
				{
					// The concrete type must have a public constructor taking the design object
					// and the runtime record, in that order, or CreateInstance throws.
					newObj = (BCSimulationObjectBase)Activator.CreateInstance(simObjType, obj, res.Value);
					break;
				}
			}
			return newObj;
		}

		/// <summary>
		/// Static method that creates a BC representing an animation
		/// </summary>
		/// <param name="simObjType"></param>
		/// <param name="state"></param>
		/// <param name="obj"></param>
		/// <returns></returns>
		public static BCSimulationObjectBase Create(Type simObjType, RuntimeState state, Entity obj)
		{
			BCSimulationObjectBase newObj = null;
			foreach (KeyValuePair<int, Arena.SimanDataProvider.Entity> res in state.Entities)
			{
				// Entities are matched by number against SimIndex rather than by name; null is
				// returned when none matches.
				if (res.Value.Number == obj.SimIndex)
				{
					newObj = (BCSimulationObjectBase)Activator.CreateInstance(simObjType, obj, res.Value);
					break;
				}
			}
			return newObj;
		}

		/// <summary>
		/// Function used to bind an animation event to an animation object
		/// </summary>
		/// <param name="anim"></param>
		public void AssignEventHandler(Animation anim)
		{
			if (anim != null)
			{
				m_animation = anim;
				// Each call subscribes again, so calling twice for the same animation would run
				// the handler twice per change.
				m_animation.ObjectChanged += Animation_ObjectChanged;
			}
		}

		void Animation_ObjectChanged(object sender, ObjectChangeEventArgs args)
		{
			// Changes can be raised off the UI thread; BeginInvoke posts the update to the
			// control's thread without waiting for it.
			if (m_engineControl.InvokeRequired)
			{
				m_engineControl.BeginInvoke(new ObjectChangedEventHandler(AnimationObjectChanged), sender, args);
			}
			else
			{
				AnimationObjectChanged(sender, args);
			}
		}

		/// <summary>
		/// Method to override for providing VRL updating
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void AnimationObjectChanged(object sender, ObjectChangeEventArgs args)
		{
		}

		/// <summary>
		/// Cleans up when BC is about to be removed
		/// </summary>
		public override void Dispose()
		{
			if (m_animation != null)
			{
				// Unsubscribing keeps the animation from holding this object alive and calling
				// into it after removal.
				m_animation.ObjectChanged -= Animation_ObjectChanged;
				m_animation = null;
			}
		}
		#endregion
	}
}
