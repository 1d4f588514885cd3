using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Represents a camera that is part of the scene tree.
	/// </summary>
	public class Camera : SceneNode
	{
		public const string IdPrefix = "4C";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}
		
		static Camera()
		{
			m_TypeProperties = GetTypeProperties(typeof(Camera), IdPrefix);	
		}
		
		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		public override string SubClass
		{
			get
			{
				return "Camera";
			}
		}

		/// <summary>
		/// Integer value representing the camera's location in the simulation engine's camera list; used for multiple camera tableaus.
		/// </summary>
		[DataProperty(8)]
		public int CameraIndex
		{
			get
			{
				// The unboxing cast requires the slot to hold a boxed int.
				return (int)((object[])this.Properties)[8];
			}
			set
			{
				this.SetProperty(8, value);
			}
		}

		/// <summary>
		/// Double value representing the camera's far clipping plane, defaulted to 99999.
		/// </summary>
		[DataProperty(9)]
		[DefaultValue(99999d)]
		public double Far
		{
			get
			{
				return (double)((object[])this.Properties)[9];
			}
			set
			{
				this.SetProperty(9, value);
			}
		}

		/// <summary>
		/// Double value representing the camera's field of view, defaulted to 72.
		/// </summary>
		[DataProperty(10)]
		[DefaultValue(72d)]
		public double FOV
		{
			get
			{
				return (double)((object[])this.Properties)[10];
			}
			set
			{
				this.SetProperty(10, value);
			}
		}

		/// <summary>
		/// Double value representing the camera's near clipping plane, defaulted to 1.
		/// </summary>
		[DataProperty(11)]
		[DefaultValue(1d)]
		public double Near
		{
			get
			{
				return (double)((object[])this.Properties)[11];
			}
			set
			{
				this.SetProperty(11, value);
			}
		}

		/// <summary>
		/// Vector that specifies the camera's target, used for pan and zoom camera types.
		/// </summary>
		[DataProperty(12)]
		public Vector Target
		{
			get
			{
				// Reads null rather than throwing when the slot is empty. Validate replaces null
				// with Vector.Empty.
				return ((object[])this.Properties)[12] as Vector;
			}
			set
			{
				this.SetProperty(12, value);
			}
		}

		/// <summary>
		/// Value representing the camera's type.
		/// </summary>
		[EnumProperty(13)]
		public CameraType Type
		{
			get
			{
				return (CameraType)((object[])this.Properties)[13];
			}
			set
			{
				this.SetProperty(13, value);
			}
		}

		/// <summary>
		/// Double value representing the width of the simulation camera display area
		/// </summary>
		[DataProperty(14)]
		[DefaultValue(300d)]
		public double Width
		{
			get
			{
				return (double)((object[])this.Properties)[14];
			}
			set
			{
				this.SetProperty(14, value);
			}
		}

		/// <summary>
		/// A null Target is replaced with Vector.Empty before base validation runs, so later code
		/// sees a vector and not null. The slot is looked up by name, so it follows the "Target"
		/// entry in the type table.
		/// </summary>
		protected override void Validate()
		{
			if (((object[])this.Properties)[TypeProperties.GetIndex("Target")] == null)
			{
				((object[])this.Properties)[TypeProperties.GetIndex("Target")] = Vector.Empty;
			}
			base.Validate();
		}

		#region Properties override for validation

		/// <summary>
		/// Camera names must be unique within the module. Unlike Entity, no value is generated.
		/// </summary>
		[ELDENIA.DataStore.Engine.Uniqueness(ELDENIA.DataStore.Engine.Scope.Module)]
		public override string Name { get { return base.Name; } set { base.Name = value; } }

		#endregion
	}
}
