/*
 * Keeps the camera assigned to a scene camera control and saves it in the layout as one XML
 * element holding the camera's ID. SetControlProperties reads that element, looks the ID up in the
 * document, wraps the found Camera in a BCCamera and sets the parent's icon from its type.
 * GetControlProperties writes the current ID back. Name and the Camera grid property show the
 * camera's name, with a fallback when none is assigned.
 */
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.ComponentModel;
using System;

using EngineLibrary;

using ELDENIA.DataStore.Engine;

using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.StandardFramework;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Collections.Forms;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.StandardFramework;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// no description available
	/// </summary>
	[PGWResourceFile("ELDENIA.Arena.UI.Visualization.Editors.ViewsConfig.SceneCameraControlProperties")]
	public class SceneCameraControlProperties : LayoutControlProperties
	{
		#region declaration Members
		private Logic.BCCamera m_camera;
		private SceneCameraControl m_parent;
		private EngineLibraryControl m_engineLibrary;
		#endregion
		
		/// <summary>
		/// no description available
		/// </summary>
		public SceneCameraControlProperties (SceneCameraControl parent) : 
			base(parent)
		{
			m_parent = parent;
			m_engineLibrary =  Vis3dServiceProvider.Instance.GetSceneWindowInstance().GetEngineLibraryControl();
		}

		#region Overrides
		/// <summary>
		/// no description available
		/// </summary>
		public override string GetControlProperties()
		{
			StringWriter stw = new StringWriter();
			XmlWriter xw = new XmlTextWriter(stw);
			// An unassigned camera is written as an empty CameraID element.
			xw.WriteElementString("CameraID", 
				(m_camera != null) ? m_camera.ID : "");
			xw.Close();
			return stw.ToString();
		}

		/// <summary>
		/// no description available
		/// </summary>
		public override void SetControlProperties(string layout)
		{
			if (! String.IsNullOrEmpty(layout))
			{
				try
				{
					XmlReader xr = new  XmlTextReader(new StringReader(layout));
					// The layout must start with the CameraID element; any other content throws,
					// and the catch below leaves the current camera unchanged.
					string cameraID = xr.ReadElementString("CameraID");
					xr.Close();
					// The cast throws if the ID names some other kind of object, and a null result
					// also leaves m_camera as it was.
					Camera omGeometry = (Camera) CDataAccessServiceProvider.Instance.
						DocumentPort.DocumentRoot.GetObjectByID(cameraID);
					if (omGeometry != null)
					{
						m_camera = new Logic.BCCamera(omGeometry, false);
						// Ortho cameras get the orthocamera icon; every other type gets
						// mayacamera.
						base.Parent.IconKey = 
							 (m_camera.Data.Type == CameraType.Ortho) ? 
							"orthocamera" : "mayacamera";
					}
				}
				catch 
				{
					// do not throw
				}
			}
		}

		/// <summary>
		/// no description available
		/// </summary>
		[Browsable(false)]
		public override string Name 
		{ 
			get 
			{ 
				if (m_camera != null)
				{
					return m_camera.Name;
				}
				return base.Name;			
			}
			// Assignments are ignored; the name always comes from the camera or from the base.
			set 
			{ 
			}
		}
		#endregion

		#region Members for property grid
		/// <summary>
		/// no description available
		/// </summary>
		[TypeConverter(typeof(CameraPropertyConverter))]
		public string Camera
		{
			get
			{
				if (m_camera != null)
				{
					return m_camera.Data.Name;
				}
				return "<unassigned>";
			}
		}

		/// <summary>
		/// no description available
		/// </summary>
		[Browsable(false)]
		public Logic.BCCamera CameraObject
		{
			get
			{
				return m_camera;
			}
		}

		/// <summary>
		/// no description available
		/// </summary>
		[Browsable(false)]
		public override string HelpTopic
		{
			get
			{
				return "Views_Config_Controls.htm";
			}
		}
		#endregion
	}
}
