/*
 * Keeps one Component for each SeriesComponent key, and each Component reads its values from a
 * data provider. A component is added in one of three ways: BindComponent checks an external
 * connected provider and a field, SetValue creates an in-memory provider on the first write, and
 * Randomize marks a component as random with a point count. Reads go through Component to the
 * provider's IDataRetrieve and fall back to zero, the point index or null when the key is missing
 * or the provider throws. GetComponentFieldSource reports the field, "@randomize" or "@userData",
 * and passing "@userData" back to BindComponent fills that key with fresh random values.
 */
using SolvoTro.IxsaVex.PBData;
namespace SolvoTro.IxsaVex.SeriesData
{
	using System;
	using System.ComponentModel;
	using System.Collections;
	using System.Windows.Forms;
	using System.Design;
	using System.Data;
	using System.Resources;

    [CLSCompliant(true)]
	public class Series
	{
		/// <summary>
		/// One entry per SeriesComponent key; adding a key that is already present would throw, so
		/// every add path first removes the key or checks that it is absent.
		/// </summary>
		private Hashtable componentMap = new Hashtable();
		private string seriesName = null;

		#region Public properties

		public string SeriesName
		{
			get {return seriesName;}
			set {seriesName = value;}
		}


		#endregion

		/// <summary>
		/// Default constructor
		/// </summary>
		public Series()
		{
			this.SeriesName = "Series Name";
		}


		public bool HasComponent(SeriesComponent seriesCompType)
		{
			if (componentMap.Contains(seriesCompType))
				return true;

			return false;
		}

		public void BindComponent(SeriesComponent seriesCompType, object dataProvider, 
			object fieldSource)
		{
			// The "@userData" marker skips every check: any existing component is dropped, and
			// five random integers from 1 to 99 are written through SetValue, which gives an
			// in-memory component rather than a randomized one.
			if (fieldSource != null && String.Compare("@userData", fieldSource.ToString()) == 0)
			{
				RemoveComponent(seriesCompType);
				this.RandomizeComponent(seriesCompType, 5, 1, 100);
				return;
			}

			if (dataProvider == null)
			{
				ArgumentException e = new ArgumentException(
					"The dataProvider parameter cannot be null.");
				throw e;
			}

			if (fieldSource == null)
			{
				ArgumentException e = new ArgumentException(
					"The fieldSource parameter cannot be null.");
				throw e;
			}

			// The old component is removed before the provider checks, so a bind that throws after
			// this point leaves the key with no component.
			if (componentMap.Contains(seriesCompType))
			{
				// Bind request on existing component, just remove the current 
				// bond...
				RemoveComponent (seriesCompType);
			}

			// Verify the data provider uses the IConnection interface, is connected, 
			// and supports the IDataProvider interface
			IConnection conn = dataProvider as IConnection;
			if (conn == null)
			{
				ArgumentException e = new ArgumentException(
					"Invalid data provider.  The passed in dataProvider does not support the IConnection interface.");
				throw e;
			}
			// The caller must open the connection first; an unopened provider is refused.
			if (!conn.IsConnected())
			{
				ArgumentException e = new ArgumentException(
					"Specified dataProvider is not connected to a data source.  Be sure to open the data provider connection before passing it in.");
				throw e;
			}

			IDataProvider dataProv = dataProvider as IDataProvider;
			if (dataProv == null)
			{
				ArgumentException e = new ArgumentException(
					"Invalid data provider.  The passed in dataProvider does not support the IDataProvider interface.");
				throw e;
			}

			// Verify the data provider also supports the IDataRetrieve interface
			IDataRetrieve dataRetrieve = dataProvider as IDataRetrieve;
			if (dataRetrieve == null)
			{
				ArgumentException e = new ArgumentException(
					"Invalid data provider.  The passed in dataProvider does not support the IDataRetrieve interface.");
				throw e;
			}

			// Verify that given the data provider set, that we can bind to 
			// the send field object...
			if (!conn.DoesFieldSourceExist(fieldSource))
			{
				ArgumentException e = new ArgumentException(
					"Specified fieldSource object does not exist in the specified data provider.");
				throw e;
			}

			// Verify that the data provder interface appears valid 
			// for this component...
			if (SeriesComponent.Label != seriesCompType && 
				!conn.IsNumberType(fieldSource) )
			{
				// Only the Label key may bind a non-numeric field; every other key needs a
				// number-type field.
				ArgumentException e = new ArgumentException(
					"Specified fieldSource object must be a number type field in order to bind this type of Tuple Component.");
				throw e;
			}

			try
			{
				// Ready to bind the component - ... Add the 
				// component to our component map...
				Component comp = new Component(dataProv, 
					fieldSource );
				componentMap.Add (seriesCompType, comp);
			}
			catch(Exception e)
			{
				throw e;
			}
		}

		/// <summary>
		/// Returns zero when the key is missing or the component throws.
		/// </summary>
		public int DataPointCount(SeriesComponent seriesCompType)
		{
			int totalDataPoints = 0;
			try 
			{
				if (!HasComponent(seriesCompType))
					return 0;

				Component comp = (Component)componentMap[seriesCompType];
				totalDataPoints = comp.DataPointCount();
			}
			catch (Exception) {}

			return totalDataPoints;
		}
		public void FindMinMaxValues(SeriesComponent seriesCompType, int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue)
		{
			minValue = 0.0;
			maxValue = 0.0;
			try 
			{
				if (!HasComponent(seriesCompType))
					return;

				Component comp = (Component)componentMap[seriesCompType];
				comp.FindMinMaxValues(startDataPoint, endDataPoint, out minValue, out maxValue);
			}
			catch (Exception) {}
		}

		/// <summary>
		/// A missing key yields the point index itself, so point 3 reads as 3.0; an
		/// ArgumentException passes through, and other failures give 0.0.
		/// </summary>
		public double GetValue(SeriesComponent seriesCompType, int dataPoint)
		{
			double val = 0.0;
			try 
			{
				if (!HasComponent(seriesCompType))
					return (double)dataPoint;

				Component comp = (Component)componentMap[seriesCompType];
				val = comp.GetValue(dataPoint);
			}
			catch (ArgumentException e)
			{
				throw e;
			}
			catch (Exception) {}

			return val;
		}

		/// <summary>
		/// A missing key gives the index as text; a failing read gives null.
		/// </summary>
		public string GetLabel(SeriesComponent seriesCompType, int dataPoint)
		{
			string label = null;
			try 
			{
				if (!HasComponent(seriesCompType))
					label = dataPoint.ToString();
				else
				{
					Component comp = (Component)componentMap[seriesCompType];
					label = comp.GetLabel(dataPoint);
				}
			}
			catch (Exception) {}

			return label;
		}

		/// <summary>
		/// Replaces any existing component with one on a RandomDataProvider with an empty field;
		/// its point count comes from totalRandomPoints, not from the provider.
		/// </summary>
		public void Randomize(SeriesComponent seriesCompType, int totalRandomPoints)
		{
			if (componentMap.Contains(seriesCompType))
			{
				// Calling Randomize on the existing component,
				// so we remove the old (non random) tuple...
				this.RemoveComponent(seriesCompType);
			}

			// Make a new tuple (randomized one)...
			try 
			{
				RandomDataProvider dataProv = new 
					RandomDataProvider();
				IDataProvider d = dataProv;
				if (d == null)
				{
					ArgumentException e = new ArgumentException(
						"Invalid data provider.  The randomizer data provider is invalid or missing.  You may need to reinstall.");
					throw e;
				}
				Component comp = new Component(d, "");
				// Mark this tuple as Randomized...
				comp.Randomize = true;
				// Set the total number of random points, this will give us our total 
				// data point count when calling generateRandomProvider later also...
				comp.TotalRandomPoints = totalRandomPoints;
				// Add this component to our component map...
				componentMap.Add (seriesCompType, comp);
			}
			catch(Exception e)
			{
				throw e;
			}
		}

		/// <summary>
		/// The Hashtable indexer yields null for a missing key, so a missing key reads as not
		/// randomized.
		/// </summary>
		public bool IsRandomized(SeriesComponent seriesCompType)
		{
			bool rand = false;

			Component comp = (Component)componentMap[seriesCompType];
			if (comp != null)
				rand = comp.Randomize;

			return rand;
		}
		
		public void SetValue(SeriesComponent seriesCompType, int dataPoint, 
			Object newValue)
		{
			// A component bound through BindComponent keeps its provider here, and the write then
			// throws ArgumentException if that provider lacks IDataInsert.
			try 
			{
				// Check to see if this component type already exists...
				Component comp = (Component)componentMap[seriesCompType];
				// A randomized component is replaced by a memory-backed one, so a single write
				// discards the random setting for this key.
				if (comp != null 
					&& comp.Randomize)
				{
					// Randomized components cannot be changed, issue a 
					// remove, then create the new component...
					componentMap.Remove (seriesCompType);
					comp = null;
				}

				// A missing key gets a new in-memory provider with an empty field, whose name
				// later reads back as "@userData".
				if (comp == null) 
				{
					// Setting a value, but this component type 
					// was previously non-existent. Create a memory resident 
					// provider...
					MemoryDataProvider memDataProv = new MemoryDataProvider();
					IDataProvider d = memDataProv;
					if (d == null)
					{
						ArgumentException e = new ArgumentException(
							"Invalid data provider.  The randomizer data provider is invalid or missing.  You may need to reinstall.");
						throw e;
					}
					comp = new Component(d, "");
					componentMap.Add(seriesCompType, comp);
				}

				// If we got this far, comp not equal to null, and is 
				// of the type Data provider, so lets do our thang....
				if (comp != null)
					comp.SetValue(dataPoint, newValue);
			}
			catch (Exception e)
			{
				throw e;
			}
		}

		public string GetComponentFieldSource(SeriesComponent seriesCompType)
		{
			string fieldSource = null;
			Component comp = (Component)componentMap[seriesCompType];
			if (comp != null)
			{
				if (comp.Randomize)
					fieldSource = "@randomize"; // Custom indicator for randomized data...
				else
					fieldSource = comp.FieldSourceName;

				if (fieldSource == null || fieldSource.Length == 0)
					fieldSource = "@userData";
			}

			return fieldSource;
		}

		/// <summary>
		/// Does nothing when the key is absent.
		/// </summary>
		public void RemoveComponent(SeriesComponent seriesCompType)
		{
			if (this.HasComponent(seriesCompType))
				componentMap.Remove(seriesCompType);
		}

		/// <summary>
		/// Each index from 0 to totalPoints - 1 gets rand.Next(minValue, maxValue), so maxValue
		/// itself never appears; because the values are written through SetValue, IsRandomized
		/// stays false.
		/// </summary>
		public void RandomizeComponent(SeriesComponent comp, int totalPoints, 
			int minValue, int maxValue)
		{
			System.Threading.Thread.Sleep(10);
			System.Random rand = new System.Random();
			for (int i=0; i<totalPoints; i++)
			{
				this.SetValue(comp, i, 
					rand.Next(minValue, maxValue));
			}
		}
	}

  


    
	/// <summary>
	/// Pairs a provider with a field object; in randomized mode the point count comes from
	/// totalRandomPoints, and the provider is not asked for it.
	/// </summary>
	internal class Component
	{
		#region Member variables

		// Member vars...
		protected bool randomize = false;
		/// <summary>
		/// Default count of ten, used only while randomize is true.
		/// </summary>
		protected int totalRandomPoints = 10;
		protected IDataProvider dataProvider = null;
		protected object field = null;

		#endregion
        #region Public properties

		public bool Randomize
		{
			get {return randomize;}
			set {randomize = value;}
		}

		
		public int TotalRandomPoints
		{
			get {return totalRandomPoints;}
			set {totalRandomPoints = value;}
		}

		/// <summary>
		/// Read-only in effect: the setter ignores its value, and the getter returns the field's
		/// ToString, or null.
		/// </summary>
		public string FieldSourceName
		{
			get 
			{
				if (field != null)
					return field.ToString();
				else
					return null;
			}
			set {}
		}

		#endregion

        #region Ctor

		public Component(IDataProvider dataProv, object fld)
            {
                this.dataProvider = dataProv;
				this.field = fld;
			}
        #endregion

		/// <summary>
		/// A provider without IDataRetrieve, or one that throws, yields zero.
		/// </summary>
		public int DataPointCount()
		{
			int totalDataPoints = 0;
			if (this.Randomize)
				totalDataPoints = this.TotalRandomPoints;
			else
			{
				try 
				{
					IDataRetrieve dataRetrieve = this.dataProvider as IDataRetrieve;
					if (dataRetrieve != null)
						totalDataPoints = dataRetrieve.DataPointCount(this.field);
				}
				catch (Exception) {}
			}

			return totalDataPoints;
		}
		/// <summary>
		/// Both outputs stay 0.0 when the provider lacks IDataRetrieve or the lookup throws.
		/// </summary>
		public void FindMinMaxValues(int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue)
		{
			minValue = 0.0;
			maxValue = 0.0;
			try 
			{
				IDataRetrieve dataRetrieve = this.dataProvider as IDataRetrieve;
				if (dataRetrieve != null)
					dataRetrieve.FindMinMaxValues(this.field, startDataPoint, endDataPoint, 
						out minValue, out maxValue);
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Returns 0.0 when the provider lacks IDataRetrieve or the read throws.
		/// </summary>
		public double GetValue(int dataPoint)
		{
			double val = 0.0;
			try 
			{
				IDataRetrieve dataRetrieve = this.dataProvider as IDataRetrieve;
				if (dataRetrieve != null)
					val = dataRetrieve.GetValue(this.field, dataPoint);
			}
			catch (Exception) 
			{}
			
			return val;
		}

		/// <summary>
		/// Returns null when the provider lacks IDataRetrieve or the read throws.
		/// </summary>
		public string GetLabel(int dataPoint)
		{
			string label = null;
			try 
			{
				IDataRetrieve dataRetrieve = this.dataProvider as IDataRetrieve;
				if (dataRetrieve != null)
					label = dataRetrieve.GetLabel(this.field, dataPoint);
			}
			catch (Exception) {}
			
			return label;
		}

		/// <summary>
		/// Writes go only through IDataInsert; a provider without it raises ArgumentException, and
		/// errors from the insert itself reach the caller.
		/// </summary>
		public void SetValue(int dataPoint, Object newValue)
		{
			try 
			{
				// Try to insert the new value...
				IDataInsert dataInsert = this.dataProvider as IDataInsert;
				if (dataInsert != null)
					dataInsert.SetValue(this.field, dataPoint, newValue);
				else
				{
					ArgumentException e = new ArgumentException(
						"This component is not bound to a data provider that allows data insertion.");
					throw e;
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}

    }
}
