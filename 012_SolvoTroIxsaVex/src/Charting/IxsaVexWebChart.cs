/*
 * Renders a chart as an ASP.NET image control: each render paints the chart into a bitmap, saves
 * it as an image file, and points the img tag's src and usemap attributes at that file and at an
 * image map the chart writes. At run time the file goes under the web root with a fresh name; at
 * design time one fixed file is overwritten. The constructor validates a license, and if that
 * fails the chart is dropped and a red notice is painted instead. Directory names and clean-up
 * limits come from registry values, with built-in defaults. OnInit settles the control and chart
 * sizes before the Width and Height setters may rescale chart objects, and OnUnload deletes a
 * bounded number of old image files.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.IO;
using System.Security;
using System.Security.Permissions;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using Microsoft.Win32;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Web control that renders the chart to an image file and emits an image tag
	/// with an image map pointing to it.
	/// </summary>
	[DefaultProperty("Text")]
	[LicenseProvider(typeof(LANROREXLicenseProvider))]
	[ToolboxData("<{0}:IxsaVexWebChart runat=server></{0}:IxsaVexWebChart>")]
	[Designer(typeof(WebChartControlDesigner))]
	[ControlBuilder(typeof(WebChartControlBuilder))]
	[DesignerSerializer(typeof(WebChartSerializer), typeof(CodeDomSerializer))]
	public class IxsaVexWebChart : WebControl
	{
		#region hidden appearance properties
		/// <summary>
		/// These appearance overrides only return the base value; they exist to carry
		/// Browsable(false), which hides them from the property browser.
		/// </summary>
		[Category("Appearance")]
		[Browsable(false)]
		public override Color BackColor
		{
			get { return base.BackColor; }
		}

		[Browsable(false)]
		[Category("Appearance")]
		public override Color BorderColor
		{
			get { return base.BorderColor; }
		}

		[Category("Appearance")]
		[Browsable(false)]
		public override Unit BorderWidth
		{
			get { return base.BorderWidth; }
		}

		[Browsable(false)]
		[Category("Appearance")]
		public override FontInfo Font
		{
			get { return base.Font; }
		}

		[Browsable(false)]
		[Category("Appearance")]
		public override string CssClass
		{
			get { return base.CssClass; }
		}

		[Category("Appearance")]
		[Browsable(false)]
		public override Color ForeColor
		{
			get { return base.ForeColor; }
		}
		#endregion hidden appearance properties

		#region size properties
		public override Unit Width
		{
			get { return base.Width; }
			set
			{
				// The old size is captured before base.Width changes so the chart can scale from
				// it, e.g. changing width from 600 to 800 at height 400 passes (600,400) and
				// (800,400).
				Size oldSize = new Size((int)base.Width.Value, (int)base.Height.Value);
				base.Width = value;

				// resize the chart objects to fit the new size
				if (this.allowAutoSizeToOccur && this.HasBeenInitialized && this.AutoSizeChartObjects)
				{
					// Rescaling waits until the other dimension is non-zero, so a control whose
					// height is still 0 is not resized to a flat size.
					if (this.Height.Value > 0)
					{
						Size newSize = new Size((int)base.Width.Value, (int)base.Height.Value);
						this.theChart.ResizeAndRepositionChartObjects(oldSize, newSize);
						// Marking the designer dirty makes it treat the control as changed after
						// the rescale.
						if (this.controlDesigner != null)
							this.controlDesigner.IsDirty = true;
					}
				}
			}
		}

		public override Unit Height
		{
			get { return base.Height; }
			set
			{
				Size oldSize = new Size((int)base.Width.Value, (int)base.Height.Value);
				base.Height = value;

				// resize the chart objects to fit the new size
				if (this.allowAutoSizeToOccur && this.HasBeenInitialized && this.AutoSizeChartObjects)
				{
					if (this.Width.Value > 0)
					{
						Size newSize = new Size((int)base.Width.Value, (int)base.Height.Value);
						this.theChart.ResizeAndRepositionChartObjects(oldSize, newSize);
						if (this.controlDesigner != null)
							this.controlDesigner.IsDirty = true;
					}
				}
			}
		}
		#endregion size properties

		#region chart properties
		[Description("Set to false to turn off auto resizing of internal chart objects.")]
		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Chart")]
		public bool AutoSizeChartObjects
		{
			get { return this.propAutoSizeChartObjects; }
			set { this.propAutoSizeChartObjects = value; }
		}

		/// <summary>
		/// The format picks both the encoder in ExportChart and the file extension in
		/// ConstructImageFileName; the default is Png.
		/// </summary>
		[Browsable(true)]
		[Category("Storage")]
		public ImageFormat ImageFormat
		{
			get { return this.propImageFormat; }
			set { this.propImageFormat = value; }
		}

		[Description("Expand to see all of the Graphic Server Chart options")]
		[TypeConverter(typeof(PropertyGridTypeConverter))]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[Editor(typeof(PropertyGridUITypeEditor), typeof(UITypeEditor))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Chart")]
		public Chart Chart
		{
			// This is null when license validation failed in the constructor.
			get { return this.theChart; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool InDesignTime
		{
			get { return this.propInDesignTime; }
			set
			{
				// The designer's Initialize sets this to true; the null check covers an unlicensed
				// control whose chart was dropped.
				this.propInDesignTime = value;
				if (this.theChart != null)
					this.Chart.AutoInvalidate = this.propInDesignTime;
			}
		}
		#endregion chart properties

		#region fields
		internal bool propAutoSizeChartObjects = true;
		internal ImageFormat propImageFormat = ImageFormat.Png;
		/// <summary>
		/// The constructor sets this to null on a LicenseException, which switches ExportChart to
		/// drawing the notice and OnInit to its early-return path.
		/// </summary>
		internal Chart theChart = new Chart();
		internal bool propInDesignTime = false;
		private LANROREXLicense license = null;
		private string runTimeImageDir = "";
		private string designTimeImageDir = "";
		private string imageFilename = "";
		private string uniqueFilename = "";
		/// <summary>
		/// A fixed name means each design-time render overwrites the same file instead of creating
		/// new ones.
		/// </summary>
		private string designTimeFileName = "dsgtime.img";
		private System.ComponentModel.Container components = null;
		internal ControlDesigner controlDesigner = null;
		internal bool HasBeenInitialized = false;
		/// <summary>
		/// Upper limit on deletions per OnUnload; zero or less turns clean-up off, and a registry
		/// value can replace it.
		/// </summary>
		internal int filesToDelete = 20;
		/// <summary>
		/// Age in minutes a run-time image must exceed before OnUnload deletes it; a registry value
		/// can replace it.
		/// </summary>
		internal int minutesOld = 30;
		/// <summary>
		/// False while OnInit assigns sizes, so the Width and Height setters do not rescale chart
		/// objects during setup.
		/// </summary>
		internal bool allowAutoSizeToOccur = true;
		#endregion fields

		public IxsaVexWebChart() : base(HtmlTextWriterTag.Img)
		{
			try
			{
				// Validate throws LicenseException when no valid license is found.
				this.license = (LANROREXLicense)LicenseManager.Validate(typeof(IxsaVexWebChart), this);
			}
			catch (LicenseException)
			{
				// no valid license, no chart
				this.theChart = null;
			}
			// The design-time directory is read here, while the run-time one is read later because
			// it needs an HTTP context.
			this.GetDesignTimeDirectory();
		}

		#region directories
		/// <summary>
		/// Reads a setting of the product from the local machine registry
		/// </summary>
		protected object GetRegValue(string valName)
		{
			try
			{
				// A missing key makes OpenSubKey return null, so GetValue throws and the catch
				// returns null, the same as a missing value.
				RegistryKey key = Registry.LocalMachine;
				key = key.OpenSubKey("SOFTWARE\\SolvoTro Technologies\\IxsaVex\\1.0");
				object value = key.GetValue(valName);
				return value;
			}
			catch (Exception)
			{
				return null;
			}
		}

		protected void GetDesignTimeDirectory()
		{
			try
			{
				object regValue = this.GetRegValue("DesignTimeDir");
				if (regValue == null)
				{
					this.designTimeImageDir = "c:\\IxsaVexDsgTimeImages";
				}
				else
				{
					this.designTimeImageDir = regValue.ToString();
					if (this.designTimeImageDir.Length == 0)
						this.designTimeImageDir = "c:\\IxsaVexDsgTimeImages";
				}

				// make sure the directory ends with a separator
				string lastChar = this.designTimeImageDir[this.designTimeImageDir.Length - 1].ToString();
				// The empty case is already replaced by the default, so indexing the last
				// character is in range; "D:\Charts" becomes "D:\Charts\" while "D:\Charts/" is
				// kept.
				if (lastChar.CompareTo("\\") != 0 && lastChar.CompareTo("/") != 0)
					this.designTimeImageDir += "\\";
			}
			catch (Exception)
			{
			}
		}

		protected void GetRunTimeDirectory()
		{
			// An empty string means not yet computed; if Context is null the method returns early
			// and tries again on the next call.
			if (this.runTimeImageDir.Length > 0)
				return;

			try
			{
				if (this.Context == null)
					return;

				object regValue = this.GetRegValue("RunTimeDir");
				string dir = "";
				if (regValue == null)
				{
					dir = "IxsaVexImages";
				}
				else
				{
					dir = regValue.ToString();
					if (dir.Length == 0)
						dir = "IxsaVexImages";
				}
				// The directory is relative to the web root, since callers prefix
				// Server.MapPath("/"); with no registry value it becomes "IxsaVexImages\".
				this.runTimeImageDir += dir;
				this.runTimeImageDir += "\\";

				object deleteCount = this.GetRegValue("FilesToDelete");
				// The cast requires an integer registry value; any other type throws, the catch
				// skips the rest, and minutesOld keeps its default.
				if (deleteCount != null)
					this.filesToDelete = (int)deleteCount;

				object minutes = this.GetRegValue("MinutesOld");
				if (minutes != null)
				{
					this.minutesOld = (int)minutes;
					// Values below one, such as 0 or -5, become 1.
					if (this.minutesOld < 1)
						this.minutesOld = 1;
				}
			}
			catch (Exception)
			{
			}
		}
		#endregion directories

		public override void Dispose()
		{
			if (this.components != null)
				this.components.Dispose();

			if (this.license != null)
			{
				this.license.Dispose();
				this.license = null;
			}
			base.Dispose();
		}

		#region image creation
		private void ConstructImageFileName()
		{
			try
			{
				// Design time uses one absolute file, while run time builds a unique name relative
				// to the web root.
				if (this.InDesignTime)
				{
					this.imageFilename = this.designTimeImageDir + this.designTimeFileName;
				}
				else
				{
					this.GetRunTimeDirectory();
					// GetTempFileName creates an empty file with a unique name, e.g.
					// "tmp1A2B.tmp"; the file is deleted at once and only its name is used.
					string tempFile = Path.GetTempFileName();
					FileInfo tempInfo = new FileInfo(tempFile);
					File.Delete(tempFile);
					this.uniqueFilename = tempInfo.Name.Replace(".tmp", "");
					// With that name, imageFilename becomes "IxsaVexImages\tmp1A2B.png" for Png,
					// and uniqueFilename "tmp1A2B" also names the image map.
					this.imageFilename = this.runTimeImageDir + Path.GetFileNameWithoutExtension(tempFile);

					// pick the extension matching the image format
					if (ImageFormat.Png == this.ImageFormat)
						this.imageFilename += ".png";
					else if (ImageFormat.Emf == this.ImageFormat)
						this.imageFilename += ".emf";
					else if (ImageFormat.Bmp == this.ImageFormat)
						this.imageFilename += ".bmp";
					else if (ImageFormat.Gif == this.ImageFormat)
						this.imageFilename += ".gif";
					else if (ImageFormat.Jpeg == this.ImageFormat)
						this.imageFilename += ".jpg";
					else if (ImageFormat.Tiff == this.ImageFormat)
						this.imageFilename += ".tif";
					else if (ImageFormat.Wmf == this.ImageFormat)
						this.imageFilename += ".wmf";
					else
						this.imageFilename += ".tmp";
				}
			}
			catch (Exception)
			{
			}

			try
			{
				// Only the design-time directory is created here; at run time the directory must
				// already exist for the save to succeed.
				if (this.InDesignTime)
					Directory.CreateDirectory(Path.GetDirectoryName(this.imageFilename));
			}
			catch (Exception)
			{
			}
		}

		private void ExportChart(int iWidth, int iHeight)
		{
			try
			{
				// The size comes from the control's Width and Height; a zero size makes the Bitmap
				// constructor throw, the outer catch swallows it, and no file is written.
				Bitmap bitmap = new Bitmap(iWidth, iHeight);
				Graphics graphics = Graphics.FromImage(bitmap);

				if (this.theChart != null)
				{
					// The chart is sized to the bitmap so its painting fills the whole image.
					this.theChart.Size = new Size(iWidth, iHeight);
					System.Windows.Forms.PaintEventArgs paintArgs = new System.Windows.Forms.PaintEventArgs(graphics, new Rectangle(0, 0, iWidth, iHeight));
					this.theChart.Paint(paintArgs, true);
				}
				else
				{
					System.Drawing.Font font = new System.Drawing.Font("Ariel", 12f);
					SolidBrush brush = new SolidBrush(Color.Red);
					PointF origin = new PointF(0f, 0f);
					System.Windows.Forms.PaintEventArgs paintArgs = new System.Windows.Forms.PaintEventArgs(graphics, new Rectangle(0, 0, iWidth, iHeight));
					paintArgs.Graphics.DrawString("Unlicensed copy of \nIxsaVexWebChart!", font, brush, origin);
				}

				string filePath = "";
				if (this.Context != null)
				{
					// At run time the relative name is appended to the web root's physical path;
					// at design time imageFilename is already an absolute path.
					filePath = this.Context.Server.MapPath("/");
					filePath += this.imageFilename;
				}
				else
				{
					filePath = this.imageFilename;
				}

				try
				{
					PermissionSet permissions = new PermissionSet(PermissionState.None);
					string directory = Path.GetDirectoryName(filePath);
					permissions.AddPermission(new FileIOPermission(FileIOPermissionAccess.Write, directory));
					// The assert grants write access to the target directory for the Save call.
					permissions.Assert();
					bitmap.Save(filePath, this.ImageFormat);
					permissions.Deny();
				}
				catch (Exception)
				{
				}
				graphics.Dispose();
			}
			catch (Exception)
			{
			}
		}
		#endregion image creation

		#region rendering
		protected override void AddAttributesToRender(HtmlTextWriter output)
		{
			try
			{
				// A new image file is written on every render, before the src attribute that
				// points to it is emitted.
				this.ConstructImageFileName();
				this.ExportChart((int)this.Width.Value, (int)this.Height.Value);

				string imageSrc = "";
				if (this.InDesignTime)
				{
					// The design-time src is the absolute file path, so the designer loads the
					// file directly.
					imageSrc = this.imageFilename;
				}
				else
				{
					// count how deep the application and the page are below the web root
					string rootPath = this.Context.Server.MapPath("/");
					string appPath = this.Context.Request.PhysicalApplicationPath;
					string relativeAppPath = appPath.Remove(0, rootPath.Length);
					int levels = 0;
					for (int i = 0; i < relativeAppPath.Length; i++)
					{
						if (relativeAppPath[i] == '\\' || relativeAppPath[i] == '/')
							levels++;
					}

					string requestPath = this.Context.Request.Path;
					int pageLevels = 0;
					for (int i = 0; i < requestPath.Length; i++)
					{
						if (requestPath[i] == '\\' || requestPath[i] == '/')
							pageLevels++;
					}
					// The request path has one separator per folder plus one before the page name.
					// It already includes the application folders. For example, "/app/sub/page.aspx"
					// has 3, and 3 - 1 = 2, giving "..\..\" + the image name.
					// That climbs from /app/sub/ to the web root, where ExportChart saved the
					// file.
					pageLevels -= 1;
					levels = pageLevels;

					for (int i = 0; i < levels; i++)
						imageSrc += "..\\";
					imageSrc += this.imageFilename;
				}

				output.AddAttribute(HtmlTextWriterAttribute.Src, imageSrc, false);
				output.AddAttribute("BORDER", "0", false);
				// The usemap id matches the name passed to RenderImageMap below, e.g.
				// "#tmp1A2B_map"; at design time uniqueFilename stays empty, giving "#_map", and
				// no map is rendered.
				if (this.uniqueFilename == null)
					output.AddAttribute("USEMAP", "#chartmap", false);
				else
					output.AddAttribute("USEMAP", "#" + this.uniqueFilename + "_map", false);

				if (this.theChart != null && !this.InDesignTime)
					this.theChart.RenderImageMap(output, this.uniqueFilename + "_map");
			}
			catch (Exception)
			{
			}
			// The base call runs even when the steps above fail, so the control's standard
			// attributes are still emitted.
			base.AddAttributesToRender(output);
		}

		protected override void Render(HtmlTextWriter output)
		{
			base.Render(output);
		}

		protected override void RenderContents(HtmlTextWriter output)
		{
			base.RenderContents(output);
		}
		#endregion rendering

		#region lifecycle
		protected override void OnInit(EventArgs e)
		{
			this.allowAutoSizeToOccur = false;
			this.HasBeenInitialized = true;

			if (this.theChart == null)
			{
				// An unlicensed control falls back to 600 by 400 so the notice bitmap has a size;
				// since allowAutoSizeToOccur stays false on this path, the size setters never
				// touch the null chart.
				if (0 == this.Width.Value)
					this.Width = 600;
				if (0 == this.Height.Value)
					this.Height = 400;
				base.OnInit(e);
				return;
			}

			if (0 == this.Width.Value)
			{
				// A zero control width takes 600 only when the chart's width is also 600; a chart
				// 500 wide leaves the control width at 0.
				if (600 == this.Chart.Size.Width)
					this.Width = 600;
			}
			if (0 == this.Height.Value)
			{
				if (400 == this.Chart.Size.Height)
					this.Height = 400;
			}

			// Both sizes still zero marks a brand-new control, so it gets the default size, layout
			// and series.
			if (0 == this.Width.Value && 0 == this.Height.Value)
			{
				// a brand new chart gets a default size and layout
				this.Width = 600;
				this.Height = 400;
				this.theChart.BestFitControlsInChart(new Size((int)this.Width.Value, (int)this.Height.Value));
				this.FirstTimeChartInit();
				if (this.controlDesigner != null)
					this.controlDesigner.IsDirty = true;
			}
			else if (-1 == this.theChart.Size.Width && -1 == this.theChart.Size.Height)
			{
				// A chart size of -1 by -1 marks a chart with no layout yet, even though the
				// control already has a size.
				this.FirstTimeChartInit();
			}

			if (this.Width.Value != this.theChart.Size.Width)
			{
				// The chart is resized only when both its width and height differ from the
				// control's.
				if (this.Height.Value != this.theChart.Size.Height)
					this.theChart.Size = new Size((int)this.Width.Value, (int)this.Height.Value);
			}

			base.OnInit(e);
			// Auto-resizing is turned on again only after base initialization, so size changes
			// from then on rescale chart objects.
			this.allowAutoSizeToOccur = true;

			if (this.AutoSizeChartObjects)
				this.theChart.BestFitControlsInChart(new Size((int)this.Width.Value, (int)this.Height.Value));
		}

		protected override void OnLoad(EventArgs e)
		{
		}

		/// <summary>
		/// Sets up the default series, axes and walls of a newly created chart
		/// </summary>
		internal void FirstTimeChartInit()
		{
			// Two series are added so that indexes 0 and 1 below exist.
			this.theChart.AddSeries();
			this.theChart.AddSeries();
			this.theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
			this.theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
			this.theChart.Legend.Border.BorderType = BorderType.Simple;

			var grid = this.theChart.Grid;
			grid.AxisY.MajorTickCount = 5;
			grid.AxisY.LabelFormatMask = "#0.";
			grid.AxisX.majorTickInterval = 1d;
			grid.Axis3DX.majorTickInterval = 1d;
			grid.Axis3DY.MajorTickCount = 5;
			grid.Axis3DY.LabelFormatMask = "#0.";

			var cage = grid.Cage;
			// Each of the six walls below gets the same look: an opaque white interior and a light
			// gray exterior at transparency 65.
			cage.Outline.Color = Color.FromArgb(228, 228, 228);

			cage.WallBottom.InteriorBackground.Color = Color.White;
			cage.WallBottom.InteriorBackground.Transparency = 0;
			cage.WallBottom.ExteriorBackground.Color = Color.LightGray;
			cage.WallBottom.ExteriorBackground.Transparency = 65;

			cage.WallBack.InteriorBackground.Color = Color.White;
			cage.WallBack.InteriorBackground.Transparency = 0;
			cage.WallBack.ExteriorBackground.Color = Color.LightGray;
			cage.WallBack.ExteriorBackground.Transparency = 65;

			cage.WallRight.InteriorBackground.Color = Color.White;
			cage.WallRight.InteriorBackground.Transparency = 0;
			cage.WallRight.ExteriorBackground.Color = Color.LightGray;
			cage.WallRight.ExteriorBackground.Transparency = 65;

			cage.WallFront.InteriorBackground.Color = Color.White;
			cage.WallFront.InteriorBackground.Transparency = 0;
			cage.WallFront.ExteriorBackground.Color = Color.LightGray;
			cage.WallFront.ExteriorBackground.Transparency = 65;

			cage.WallLeft.InteriorBackground.Color = Color.White;
			cage.WallLeft.InteriorBackground.Transparency = 0;
			cage.WallLeft.ExteriorBackground.Color = Color.LightGray;
			cage.WallLeft.ExteriorBackground.Transparency = 65;

			cage.WallTop.InteriorBackground.Color = Color.White;
			cage.WallTop.InteriorBackground.Transparency = 0;
			cage.WallTop.ExteriorBackground.Color = Color.LightGray;
			cage.WallTop.ExteriorBackground.Transparency = 65;

			// The recalculation runs after all settings so the chart reflects the new series and
			// axis options.
			this.theChart.ReconcileDataAndRecalc();
		}

		/// <summary>
		/// Asks the designer to refresh the design time html of the control
		/// </summary>
		public void RegenDesignTimeHtml()
		{
			// Without an attached designer, or outside design time, there is no design-time HTML
			// to refresh.
			if (this.InDesignTime && this.controlDesigner != null)
				this.controlDesigner.UpdateDesignTimeHtml();
		}

		/// <summary>
		/// Removes a limited number of old chart images from the run time image directory
		/// </summary>
		protected override void OnUnload(EventArgs e)
		{
			// A registry value of 0 or less turns clean-up off.
			if (this.filesToDelete <= 0)
				return;

			try
			{
				if (!this.InDesignTime)
				{
					this.GetRunTimeDirectory();
					string imageDir = this.Context.Server.MapPath("/");
					imageDir += this.runTimeImageDir;
					// GetFiles throws when the directory does not exist; the catch then skips
					// clean-up for this request.
					string[] files = Directory.GetFiles(imageDir);
					int deleted = 0;

					PermissionSet permissions = new PermissionSet(PermissionState.None);
					permissions.AddPermission(new FileIOPermission(FileIOPermissionAccess.AllAccess, imageDir));
					permissions.Assert();

					foreach (string file in files)
					{
						DateTime created = File.GetCreationTime(file);
						// With minutesOld 30, a file created 45 minutes ago is before the cutoff
						// and is deleted, while one created 10 minutes ago is kept.
						DateTime cutoff = DateTime.Now.AddMinutes(this.minutesOld * -1);
						if (created < cutoff)
						{
							try
							{
								File.Delete(file);
								deleted++;
							}
							catch (Exception)
							{
							}
						}
						// The count is checked after each file, so one unload deletes at most
						// filesToDelete files, 20 by default.
						if (deleted >= this.filesToDelete)
							break;
					}
					permissions.Deny();
				}
			}
			catch (Exception)
			{
			}
			// The base handler runs whether or not the clean-up succeeded.
			base.OnUnload(e);
		}
		#endregion lifecycle
	}

	/// <summary>
	/// The builder adds nothing to ControlBuilder's default parsing.
	/// </summary>
	public class WebChartControlBuilder : ControlBuilder
	{
		public WebChartControlBuilder()
		{
		}
	}
}
