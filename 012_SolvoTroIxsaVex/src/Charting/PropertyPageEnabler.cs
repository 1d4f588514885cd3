using System;
using System.ComponentModel;
using System.Xml;
using System.Security.Permissions;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Enables/disables display of property pages.
	/// </summary>
	[
	DescriptionAttribute("Expand to see possible property pages."),
	TypeConverter(typeof(PropertyPageEnablerConverter)),
	BrowsableAttribute(true)
	]
	public class PropertyPageEnabler:PropertyObject
	{
		/// <summary>
		/// Each field initialiser here must match the DefaultValueAttribute on its property.
		/// Otherwise the designer treats the default as a change and serializes it, and Reset
		/// restores a different value.
		/// </summary>
		internal ContextMenuItem propContextMenuItems = ContextMenuItem.Both;
		internal PropertyPage propStartingPropertyPage = PropertyPage.Series;
		internal bool propDisplayAboutPage = true;
		internal bool propDisplayAnnotationPage = true;
		internal bool propDisplayAxisPage = true;
		internal bool propDisplayGalleryPage = true;
		internal bool propDisplayLegendPage = true;
		internal bool propDisplayQuickLayoutPage = true;
		internal bool propDisplaySeriesPage = true;
		internal bool propDisplayTitlePage = true;
		internal bool propDisplaySystemPage = true;
		internal bool propDisplay3DPage = true;
		
		/// <remarks>
		/// Internal constructor.
		/// </remarks>
		public PropertyPageEnabler()
		{
		}
		
		/// <summary>
		/// Specifies which context menu items to use at run-time.
		/// </summary>
		[
		DefaultValueAttribute(ContextMenuItem.Both),
		DescriptionAttribute("Specifies which context menu items to use at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public ContextMenuItem ContextMenuItems
		{
			get { return propContextMenuItems; }
			set { propContextMenuItems = value; }
		}

		/// <summary>
		/// Specifies the property page to initially display when used at run-time.
		/// </summary>
		[
		DefaultValueAttribute(PropertyPage.Series),
		DescriptionAttribute("Specifies the property page to initially display when used at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public PropertyPage StartingPropertyPage
		{
			get { return propStartingPropertyPage; }
			set { propStartingPropertyPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the About page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the About page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayAboutPage
		{
			get { return propDisplayAboutPage; }
			set { propDisplayAboutPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Annotation page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Annotation page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayAnnotationPage
		{
			get { return propDisplayAnnotationPage; }
			set { propDisplayAnnotationPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Axis page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Axis page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayAxisPage
		{
			get { return propDisplayAxisPage; }
			set { propDisplayAxisPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Gallery page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Gallery page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayGalleryPage
		{
			get { return propDisplayGalleryPage; }
			set { propDisplayGalleryPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Legend page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Legend page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayLegendPage
		{
			get { return propDisplayLegendPage; }
			set { propDisplayLegendPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Quick Layout page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Quick Layout page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayQuickLayoutPage
		{
			get { return propDisplayQuickLayoutPage; }
			set { propDisplayQuickLayoutPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Series page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Series page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplaySeriesPage
		{
			get { return propDisplaySeriesPage; }
			set { propDisplaySeriesPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the Title page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the Title page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplayTitlePage
		{
			get { return propDisplayTitlePage; }
			set { propDisplayTitlePage = value; }
		}

		/// <summary>
		/// Indicates if we should display the System page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the System page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool DisplaySystemPage
		{
			get { return propDisplaySystemPage; }
			set { propDisplaySystemPage = value; }
		}

		/// <summary>
		/// Indicates if we should display the 3D page at run-time.
		/// </summary>
		[
		DefaultValueAttribute(true),
		DescriptionAttribute("Indicates if we should display the 3D page at run-time."),
		NotifyParentPropertyAttribute(true),
		BrowsableAttribute(true)
		]
		public bool Display3DPage
		{
			get { return propDisplay3DPage; }
			set { propDisplay3DPage = value; }
		}

		/// <summary>
		/// Serializes the object to XML.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// Write failures are swallowed, so a template can hold only the elements written
			// before the failure.
			try
			{
				// Elements are written in a fixed order that SerializeFromElement reads back in
				// the same order. Adding a flag means adding a write here and a read at the same
				// position there. Only these eight flags go into the template.
				writer.WriteElementString ("displayAboutPage", propDisplayAboutPage.ToString());
				writer.WriteElementString ("displayAnnotationPage", propDisplayAnnotationPage.ToString());
				writer.WriteElementString ("displayAxisPage", propDisplayAxisPage.ToString());
				writer.WriteElementString ("displayGalleryPage", propDisplayGalleryPage.ToString());
				writer.WriteElementString ("displaySeriesPage", propDisplaySeriesPage.ToString());
				writer.WriteElementString ("displayTitlePage", propDisplayTitlePage.ToString());
				writer.WriteElementString ("displaySystemPage", propDisplaySystemPage.ToString());
				writer.WriteElementString ("display3DPage", propDisplay3DPage.ToString());
			}
			catch (Exception)
			{}
		}

		/// <summary>
		/// Deserializes the object from XML.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// ReadElementString throws when the next element has another name, and the catch ends
			// reading there. Flags before the mismatch take the template's values; later ones keep
			// their current values.
			try
			{
				// bool.Parse accepts the "True"/"False" text that bool.ToString() writes, ignoring
				// case.
				propDisplayAboutPage = bool.Parse (reader.ReadElementString ("displayAboutPage"));
				propDisplayAnnotationPage = bool.Parse (reader.ReadElementString ("displayAnnotationPage"));
				propDisplayAxisPage = bool.Parse (reader.ReadElementString ("displayAxisPage"));
				propDisplayGalleryPage = bool.Parse (reader.ReadElementString ("displayGalleryPage"));
				propDisplaySeriesPage = bool.Parse (reader.ReadElementString ("displaySeriesPage"));
				propDisplayTitlePage = bool.Parse (reader.ReadElementString ("displayTitlePage"));
				propDisplaySystemPage = bool.Parse (reader.ReadElementString ("displaySystemPage"));
				propDisplay3DPage = bool.Parse (reader.ReadElementString ("display3DPage"));
			}
			catch (Exception)
			{}
		}
	}
}
