using System;
using System.Collections.Generic;

using ELDENIA.DataStore.Engine;  

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a Model Panel.
  /// </summary>
	public class Panel : DSBase, IPanel
	{
    #region Class Properties

      /// <summary>
		/// ID Prefix - Returns "28"
		/// </summary>
		public new const string IdPrefix = "28";

    /// <summary>
    /// Shared by every Panel; it is set only in the static constructor.
    /// </summary>
    private static TypePropertiesArray m_TypeProperties;
    /// <summary>
    /// Type Properties Information - calls with GetTypeProperties - No special attributes are handled
    /// </summary>
    public new static TypePropertiesArray TypePropertiesInfo
    {
      get { return m_TypeProperties; }
    }

    /// <summary>
    /// The static constructor builds the type property table once per type, keyed by the "28"
    /// prefix, before any instance uses TypeProperties.
    /// </summary>
    static Panel()
    {
      m_TypeProperties =
        GetTypeProperties(typeof (Panel),
                          IdPrefix);
    }
	#endregion

    /// <summary>
    /// Type Properties - calls with TypePropertiesInfo
    /// </summary>
	  protected override TypePropertiesArray TypeProperties
    {
      get { return m_TypeProperties; }
    }

    /// <summary>
    /// Class ID - calls with IdPrefix
    /// </summary>
    protected override string ClassID
    {
      get { return IdPrefix; }
    }
    #region IPanel Members

    /// <summary>
    /// Returns a pointer to the IComponent
    /// </summary>
    IComponent IPanel.Component
    {
      // Explicit interface member: it exposes the same stored object through IComponent, giving
      // null if it is not one.
      get { return this.Component as IComponent; }
    }

		/// <summary>
		/// The Model Panels component.
		/// </summary>
		[SingleOwnerProperty]
		[AltType( typeof( Control ) )]
		[AltType( typeof( Container ) )]
		[ObjectProperty( ( int )PanelPropertyIndex.Component, Validate = false )]
    public Component Component
    {
      get
      {
        // The slot may hold a Container or a Control, as the AltType attributes list, or be null
        // when no component is set.
        return ( Component )Properties[ ( int )PanelPropertyIndex.Component ];
      }
    }

    /// <summary>
    /// Sets the Model Panels Component to a Container
    /// </summary>
    /// <returns>Container object</returns>
    public Container SetComponentContainer()
    {
      // Any existing component is removed before the new Container is created, so the panel holds
      // one component at a time and the old one is not left behind when the property is
      // overwritten.
      if( Component != null )
        RemoveComponent();

      // The Container is built with an owned-object init structure, so this panel owns it; the
      // property is marked single-owner.
      Container _Container = Serializable.CreateNew( CreateOwnedObjectInitStructure(), typeof( Container ) ) as Container;

      // Storing the new object in the Component slot is the step that links it to the panel; until
      // then the Container exists but is unreachable from here.
      SetProperty( ( int )PanelPropertyIndex.Component, _Container );
      return _Container;
    }

    /// <summary>
    /// Renders an XferString to a Container linked to the ModelPanel
    /// </summary>
    /// <param name="data">XferString</param>
    /// <param name="type">Render Type</param>
    /// <returns>Container</returns>
    public Container RenderComponentContainerXferString( string data, RenderType type )
    {
      return RenderXferString( data, type, this, typeof( Container ) ) as Container;
    }

    /// <summary>
    /// Pastes a Container as the Model Panels component
    /// </summary>
    /// <param name="root">Component to paste</param>
    /// <param name="type">Paste Type</param>
    public void PasteComponent( Container root, RenderType type )
    {
      // The paste goes into the Component slot of this panel; the Control overload passes the same
      // index and the same literal 3.
      PasteRenderedObject( this, ( int )PanelPropertyIndex.Component, root, 3, type );
    }

    /// <summary>
    /// Sets the Model Panels Component to a Container using a XmlTemplate
    /// </summary>
    /// <param name="data">Xml Template</param>
    /// <returns>Container object</returns>
    public Container SetComponentContainerFromXmlTemplate( string data )
    {
      return SetComponentContainerFromXmlTemplate( data, false );
    }

    /// <summary>
    /// Sets the Model Panels Component to a Container using a XmlTemplate
    /// </summary>
    /// <param name="data">Xml Template</param>
    /// <param name="keepIds">True to keep Ids intact</param>
    /// <returns>Container object</returns>
    public Container SetComponentContainerFromXmlTemplate( string data, bool keepIds )
    {
      // The new Container is created in the Component slot; keepIds chooses whether the template's
      // ids are kept, and the one-argument overload passes false.
      return CreateFromXmlTemplate<Container>( data, this, ( int )PanelPropertyIndex.Component, keepIds );
    }

    /// <summary>
    /// Sets the Model Panels Component to a Control
    /// </summary>
    /// <returns>Control object</returns>
    public Control SetComponentControl()
    {
      // As with the Container path, the current component is removed first, so switching from a
      // Container to a Control leaves only the Control.
      if( Component != null )
        RemoveComponent();

      // The Control is created as an object owned by this panel, matching the single-owner
      // Component property.
      Control _Control = Serializable.CreateNew( CreateOwnedObjectInitStructure(), typeof( Control ) ) as Control;

      SetProperty( ( int )PanelPropertyIndex.Component, _Control );
      return _Control;
    }

    /// <summary>
    /// Renders an XferString to a Control linked to the ModelPanel
    /// </summary>
    /// <param name="data">XferString</param>
    /// <param name="type">Render Type</param>
    /// <returns>Control</returns>
    public Control RenderComponentControlXferString( string data, RenderType type )
    {
      return RenderXferString( data, type, this, typeof( Control ) ) as Control;
    }

    /// <summary>
    /// Pastes a Control as the Model Panels component
    /// </summary>
    /// <param name="root">Component to paste</param>
    /// <param name="type">Paste Type</param>
    public void PasteComponent( Control root, RenderType type )
    {
      PasteRenderedObject( this, ( int )PanelPropertyIndex.Component, root, 3, type );
    }

    /// <summary>
    /// Sets the Model Panels Component to a Control using a XmlTemplate
    /// </summary>
    /// <param name="data">Xml Template</param>
    /// <returns>Control object</returns>
    public Control SetComponentControlFromXmlTemplate( string data )
    {
      return SetComponentControlFromXmlTemplate( data, false );
    }

    /// <summary>
    /// Sets the Model Panels Component to a Control using a XmlTemplate
    /// </summary>
    /// <param name="data">Xml Template</param>
    /// <param name="keepIds">True to keep Ids intact</param>
    /// <returns>Control object</returns>
    public Control SetComponentControlFromXmlTemplate( string data, bool keepIds )
    {
      // Same as the Container template path, but the object is typed as Control; the one-argument
      // overload passes false for keepIds.
      return CreateFromXmlTemplate<Control>( data, this, ( int )PanelPropertyIndex.Component, keepIds );
    }

    /// <summary>
    /// Removes the ModelPanel Component
    /// </summary>
    public void RemoveComponent()
    {
      // A panel with no component is allowed; removing then does nothing instead of failing.
      if( Component != null )
        Component.Remove();
    }

    /// <summary>
    /// Explicit interface members forward to the public methods, so both paths share the
    /// remove-then-create order.
    /// </summary>
    IContainer IPanel.SetComponentContainer()
    {
      return SetComponentContainer();
    }

    IControl IPanel.SetComponentControl()
    {
      return SetComponentControl();
    }
    #endregion
	}
}
