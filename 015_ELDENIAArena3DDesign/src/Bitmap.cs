/*
 * Describes a scalable scene element whose image comes from a library resource file referenced by
 * ID. The ID string is stored in property slot 7. The ResourceFile getter resolves that ID through
 * GetReferenceProperty, and the setter stores the reference at the same slot. GetFileName reads
 * the name of the resolved file.
 */
using System;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Represents a bitmap element with texture image data.
	/// </summary>
	public class Bitmap : ScalableSceneElement, IGraphicResource
	{
		public const string IdPrefix = "3B";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}
		
		static Bitmap()
		{
			m_TypeProperties = GetTypeProperties(typeof(Bitmap), IdPrefix);	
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
				return "Bitmap";
			}
		}

		/// <summary>
		/// Reference ID to library Resource property.
		/// </summary>
		[DataProperty(7, PropertyName = "ResourceFile")]
		[ReferenceProperty()]		
		public string ResourceFileID
		{
			get
			{
				return (string)((object[])this.Properties)[7];
			}
		}

		/// <summary>
		/// Image filename into library when displaying texture.
		/// </summary>
		[XmlIgnore()]
		[SingleReferenceProperty()]
		public ResourceFile ResourceFile
		{
			get
			{
			    // A disposed bitmap throws here, before any reference lookup is attempted.
			    if (IsDisposed)
					throw new ObjectDisposedException("Bitmap");
                return GetReferenceProperty("47", ResourceFileID) as ResourceFile;
			}
			set
			{
				SetReferenceProperty(7, value);
			}
		}

		public string GetFileName()
		{
			// This yields null when the ID resolves to nothing or to an object that is not a
			// ResourceFile, because the as cast then gives null. It also throws if the bitmap has
			// been disposed.
			return ResourceFile != null ? ResourceFile.Name : null;
		}
	}
}
