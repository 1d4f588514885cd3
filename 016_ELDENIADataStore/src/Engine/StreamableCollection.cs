/*
 * Adds stream rendering on top of cloning. Initialization with an InitStreamStructure records the
 * render type and whether IDs are kept. During deserialization, owned members then get the same
 * stream structure, and reference IDs are suffixed unless IDs are kept. After loading, the
 * collection stays marked as rendered until ValidateRenderedObject clears it.
 */
using System;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class StreamableCollection : CloneableCollection, IPasteValidation
	{
		private bool m_isRenderStream;
		private bool m_isRendered;
		private RenderType m_renderType;
		private bool m_keepIds;

		#region RenderStream
		protected bool IsRenderStream
		{
			get { return m_isRenderStream; }
		}

		protected bool IsRendered
		{
			get { return m_isRendered; }
		}

		protected RenderType RenderType
		{
			get { return m_renderType; }
		}
		#endregion

		protected override void CreateSerializable(InitStructure init, XmlReader reader)
		{
			try
			{
				base.CreateSerializable(init, reader);

				// IsRenderStream holds only during construction; the finally block resets it even
				// when loading fails. IsRendered stays true after a successful stream load.
				if (IsRenderStream) m_isRendered = true;
			}
			finally
			{
				m_isRenderStream = false;
			}
		}

		protected override void Initialize(InitStructure init)
		{
			if (init is InitStreamStructure)
			{
				// These are set before base.Initialize, so they are already in place for the rest
				// of construction.
				m_isRenderStream = true;
				m_renderType = ((InitStreamStructure)init).RenderType;
				m_keepIds = ((InitStreamStructure)init).KeepIdentifiers;
			}
			base.Initialize(init);
		}

		protected string DeserializeReferenceMember(System.Xml.XmlReader reader)
		{
			// For example, a reference "12" read from a render stream without kept IDs becomes
			// "12OLD".
			return reader.ReadString() + ((IsRenderStream && !m_keepIds) ? "OLD" : "");
		}

		protected Serializable DeserializeOwnedMember(System.Type itemType, System.Xml.XmlReader reader)
		{
			if (IsRenderStream) return Serializable.Create(new InitStreamStructure(RenderType, m_keepIds, ObjectRoot, this), itemType, reader);
			return Serializable.Create(new InitStructure(ObjectRoot, this), itemType, reader);
		}

		protected virtual void ValidateCopiedObject(Serializable parent)
		{
			// Iterates over an array copy, so items may change the list while they validate. Each
			// item is given this collection as its parent.
			foreach(object item in m_list.ToArray()) {
			    IPasteValidation pasteItem = item as IPasteValidation;
				if (pasteItem != null)
				{
					pasteItem.ValidateRenderedObject(this);
				}
			}
		}

		protected void ValidateRenderedObject(Serializable parent)
		{
			this.m_isRendered = false;

			// The rendered flag is always cleared, but items are validated only for
			// RenderType.Copy.
			if (RenderType == RenderType.Copy) ValidateCopiedObject(parent);
		}

		#region IPasteValidation Members

		void IPasteValidation.ValidateRenderedObject(Serializable parent)
		{
			ValidateRenderedObject(parent);
		}

		#endregion

		protected override InitStructure CreateOwnedObjectInitStructure()
		{
			// While rendered, newly created owned objects also receive the stream settings.
			if (IsRendered) return new InitStreamStructure(RenderType, m_keepIds, ObjectRoot, this);

			return base.CreateOwnedObjectInitStructure();
		}
	}
}
