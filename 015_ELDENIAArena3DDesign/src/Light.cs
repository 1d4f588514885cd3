using System;

using ELDENIA.DataStore.Engine;  

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Level of light to use.
  /// </summary>
  public enum LightTheme
  {
    /// <summary>
    /// 3 lights
    /// </summary>
		ThreeLights,

    /// <summary>
    /// 2 lights
    /// </summary>
		TwoLights,

    /// <summary>
    /// 1 light
    /// </summary>
		Sun,
  }

  /// <summary>
  /// Defines LightType
  /// </summary>
  public enum LightType
  {
    /// <summary>
    /// A spot Light
    /// </summary>
		Spot = 0,

    /// <summary>
    /// A Point Light
    /// </summary>
    Point = 1,

    /// <summary>
    /// A directional light
    /// </summary>
    Directional = 2,
  }

  #region Light

  /// <summary>
  /// Defines a Light
  /// </summary>
  public class Light : SceneNode
  {
    #region Class Properties

    /// <summary>
		/// ID Prefix - Returns "2E"
		/// </summary>
		public new const string IdPrefix = "2E";

    private static TypePropertiesArray m_TypeProperties;
    /// <summary>
    /// Type Properties Information - calls with GetTypeProperties - No special attributes are handled
    /// </summary>
    public new static TypePropertiesArray TypePropertiesInfo
    {
      get { return m_TypeProperties; }
    }

    static Light()
    {
      // Built once for Light with the "2E" prefix; the indices 8 to 17 used below are its property
      // slots.
      m_TypeProperties =
        GetTypeProperties(typeof (Light),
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

    /// <summary>
    /// Returns "Light". Prefix for Display GUID and Display Name
    /// </summary>
    public override string SubClass
    {
      get { return "Light"; }
    }

    /// <summary>
    /// Light ambient color
    /// </summary>
    [DataProperty( 8 )]
    public int AmbientColor
    {
      get { return ( int )Properties[ 8 ]; }
      set { SetProperty( 8, value ); }
    }

    /// <summary>
    /// Light attenuation
    /// </summary>
    [DataProperty( 9 )]
    public Vector Attenuation
    {
      // This getter may return null until Validate has filled in the attenuation.
      get { return Properties[ 9 ] as Vector; }
      set { SetProperty( 9, value ); }
    }

    /// <summary>
    /// True if the light casts shadows
    /// </summary>
    [DataProperty( 10 )]
    public bool CastShadow
    {
      get { return ( bool )Properties[ 10 ]; }
      set { SetProperty( 10, value ); }
    }

    /// <summary>
    /// Light diffuse color
    /// </summary>
    [DataProperty( 11 )]
    public int DiffuseColor
    {
      get { return ( int )Properties[ 11 ]; }
      set { SetProperty( 11, value ); }
    }

    /// <summary>
    /// Light fall off
    /// </summary>
    [DataProperty( 12 )]
    public double FallOff
    {
      get { return ( double )Properties[ 12 ]; }
      set { SetProperty( 12, value ); }
    }

    /// <summary>
    /// Light inner cone
    /// </summary>
    [DataProperty( 13 )]
    public double InnerCone
    {
      get { return ( double )Properties[ 13 ]; }
      set { SetProperty( 13, value ); }
    }

    /// <summary>
    /// Type of light
    /// </summary>
    [EnumProperty( 14 )]
    public LightType LightType
    {
      // The stored value is cast to LightType; the values are Spot 0, Point 1 and Directional 2.
      get { return ( LightType )Properties[ 14 ]; }
      set { SetProperty( 14, value ); }
    }

    /// <summary>
    /// Light outer cone
    /// </summary>
    [DataProperty( 15 )]
    public double OuterCone
    {
      get { return ( double )Properties[ 15 ]; }
      set { SetProperty( 15, value ); }
    }

    /// <summary>
    /// Light radius
    /// </summary>
    [DataProperty( 16 )]
    public double Radius
    {
      get { return ( double )Properties[ 16 ]; }
      set { SetProperty( 16, value ); }
    }

    /// <summary>
    /// Light specular color
    /// </summary>
    [DataProperty( 17 )]
    public int SpecularColor
    {
      get { return ( int )Properties[ 17 ]; }
      set { SetProperty( 17, value ); }
    }

    /// <summary>
    /// Makes sure the attenuation is set before validating
    /// </summary>
    protected override void Validate()
    {
      // The index is looked up by name in the type table rather than written as 9, so it follows
      // the table's own numbering.
      int attenuationIndex = TypeProperties.GetIndex( "Attenuation" );
      // Attenuation is the only reference-typed light property here and may be null; it is
      // replaced with Vector.Empty before the base validation runs.
      if( Properties[ attenuationIndex ] == null )
        Properties[ attenuationIndex ] = Vector.Empty;

      // The base validation runs after the default is filled in, so it never sees a null
      // attenuation.
      base.Validate();
    }

    /// <summary>
    /// Light name
    /// </summary>
    [Uniqueness( Scope.Parent )]
    public override string Name
    {
      get { return base.Name; }
      set { base.Name = value; }
    }
	}

  #endregion
}
