/*
 * Reads a playback file into memory. Load opens the file, and ReadDocHeader consumes six text
 * header lines plus a marker byte that chooses binary or ASCII reading. ParseData then walks the
 * chosen PbkFile reader in a fixed order: header, tables, initial events and body events. The
 * ASCII form interleaves label strings, which the parse methods read and, for the header, check;
 * the binary form has none. Table entries go into Initials, initial events into Initials.Batch and
 * later events into BodyEvents. The version taken from the fourth header line decides whether the
 * entity type table is read, and it is passed to every event parser.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Class to read and parse PBF files.
	/// </summary>
	public class PBFReader
	{
		/// <summary>
		/// Version that SmEvent.ParseEvent(PbkFile) assumes when no document version is passed.
		/// </summary>
		public const int PBF_CURRENT_VERSION = 559;
		/// <summary>
		/// First version whose table section ends with an entity type table; ParseTablesSection
		/// compares DocumentVersion against it.
		/// </summary>
		public const int PBF_VERSION_ADDEDENTITYTYPE = 559;

		#region Fields

		protected bool m_isLoaded;
		protected RuntimeInitials m_initials;
		protected List<SmEvent> m_bodyEvents;

		/// <summary>
		/// Reader for everything after the text header, created by LoadAscii or LoadBinary and
		/// shared by every Parse method, which must run in file order on it.
		/// </summary>
		protected PbkFile m_data;
		/// <summary>
		/// The six raw header lines from ReadDocHeader, without their '\n'. This stays null when
		/// LoadAscii or LoadBinary is called directly on a stream.
		/// </summary>
		protected string[] m_docHeaderLines;
		/// <summary>
		/// Cached by DocumentVersion; 0 means not yet parsed or not parsable.
		/// </summary>
		protected int m_docVersion;

		#endregion Fields

		#region Constructor(s)
		/// <summary>
		/// Initializes a new instance of the SmReader class.
		/// </summary>
		public PBFReader()
		{
			m_isLoaded = false;
			// Initials and BodyEvents exist before any load, so they are never null, only empty.
			m_initials = new RuntimeInitials();
			m_bodyEvents = new List<SmEvent>();
		}
		#endregion Constructor(s)

		#region Properties

		public bool IsLoaded { get { return m_isLoaded; } }
		public RuntimeInitials Initials { get { return m_initials; } }
		public List<SmEvent> BodyEvents { get { return m_bodyEvents; } }
		public int DocumentVersion
		{
			get
			{
				// The version is parsed lazily from the fourth header line, taking the text after
				// its first colon. A line ending in ": 559" gives 559, since int.TryParse accepts
				// the leading space. A missing colon, a colon at the very end, fewer than four
				// lines or non-numeric text leaves 0, and a 0 is parsed again on every call.
				if (m_docVersion == 0 && m_docHeaderLines != null && m_docHeaderLines.Length > 3)
				{
					string verLine = m_docHeaderLines[3].Trim();
					int verSep = verLine.IndexOf(':');
					if (verSep != -1 && verSep < verLine.Length - 1)
						int.TryParse(verLine.Substring(verSep + 1), out m_docVersion);
				}

				return m_docVersion;
			}
		}

		#endregion Properties

		#region Methods

		/// <summary>
		/// Reads exactly six lines one character at a time, then one more byte. A byte equal to 26
		/// marks the rest as binary; otherwise one further character is skipped and the rest is
		/// read as ASCII. There is no end-of-stream check, so a short file makes ReadChar throw.
		/// </summary>
		protected bool ReadDocHeader(Stream data)
		{
			StringBuilder line = new StringBuilder();
			BinaryReader rdr = new BinaryReader(data);

			m_docHeaderLines = new string[6];
			for (int n = 0; n < 6; n++)
			{
				// The builder is reused for every header line, so it is emptied before each one.
				line.Clear();
				char c;
				while ((c = rdr.ReadChar()) != '\n')
				{
					line.Append(c);
				}
				m_docHeaderLines[n] = line.ToString();
			}
			bool isBinary = rdr.ReadByte() == 26;
			if (!isBinary)
			{
				rdr.ReadChar();
			}

			return isBinary;
		}

		/// <summary>
		/// A missing file throws FileNotFoundException before anything is opened. The same stream
		/// carries on from the header into LoadBinary or LoadAscii, so the header is always
		/// consumed first.
		/// </summary>
		public void Load(string file)
		{
			if (!File.Exists(file))
			{
				throw new FileNotFoundException(String.Format("File \"{0}\" cannot be found.", file));
			}

			// FileShare.ReadWrite lets the file be read while another process still has it open
			// for writing.
			Stream data = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
			if (ReadDocHeader(data))
				LoadBinary(data);
			else
				LoadAscii(data);
		}

		/// <summary>
		/// Can also be called with a stream already positioned past the header. In that case
		/// m_docHeaderLines stays null and DocumentVersion is 0. m_isLoaded is set once ParseData
		/// returns, whatever it returned.
		/// </summary>
		public void LoadAscii(Stream data)
		{
			m_data = new PbkAscii(new StreamReader(data));
			ParseData();
			m_data.Close();
			m_isLoaded = true;
		}

		public void LoadBinary(Stream data)
		{
			m_data = new PbkBinary(new BinaryReader(data));
			ParseData();
			m_data.Close();
			m_isLoaded = true;
		}
		
		/// <summary>
		/// The four sections are read strictly in file order, because each step leaves the reader
		/// where the next one begins. Any exception stops parsing, is shown in a message box and
		/// becomes false. Whatever was already added to Initials and BodyEvents is kept.
		/// </summary>
		protected bool ParseData()
		{
			try
			{
				ParseHeader();
				ParseTablesSection();
				ParseInitSection();
				ParseBodySection();
			}
			catch (Exception e)
			{
				MessageBox.Show(e.ToString());
				return false;
			}

			return true;
		}

		/// <summary>
		/// Reads six values in a fixed order, three ints and three doubles. In ASCII each value is
		/// followed by its label, and any label that does not match exactly throws, which ParseData
		/// turns into a failed load.
		/// </summary>
		protected void ParseHeader()
		{
			// Maximum number of entities that can be created
			m_initials.Header.MaxEntities = m_data.ReadInt();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "MaxEntities")
					throw new Exception("Invalid header entry.");
			}

			// Base time units
			m_initials.Header.BaseTimeUnits = m_data.ReadInt();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "BaseTimeUnits")
					throw new Exception("Invalid header entry.");
			}

			// Base time units per hour
			m_initials.Header.BaseTimeUnitsPerHour = m_data.ReadDouble();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "BaseTimeUnitsPerHour")
					throw new Exception("Invalid header entry.");
			}

			// Hours per day
			m_initials.Header.HoursPerDay = m_data.ReadDouble();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "HoursPerDay")
					throw new Exception("Invalid header entry.");
			}

			// Start date and time
			m_initials.Header.StartDateTime = m_data.ReadDouble();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "StartDateTime")
					throw new Exception("Invalid header entry.");
			}

			// Maximum number of replications
			m_initials.Header.MaxReplications = m_data.ReadInt();
			if (m_data is PbkAscii)
			{
				if (m_data.ReadString() != "MaxReplications")
					throw new Exception("Invalid header entry.");
			}
		}

		protected void ParseTablesSection()
		{
			// The three lines before the first table are skipped without being checked.
			m_data.ReadLines(3);

			// Each table starts with an item count, followed in ASCII by a label that is read but
			// not checked. Each item begins with an integer that is read and dropped. The order of
			// these calls must match the order of the tables in the file.
			ParsePictureTable();		// Picture/Animate table
			ParseQueueTable();			// Queue table
			ParseStorageTable();		// Storage table
			ParseResourceTable();		// Resource table
			ParseStationTable();		// Station table
			ParseIntersectionTable();	// Intersection table
			ParseNetworkLinkTable();	// Network Link table
			ParseSegmentSetTable();		// Segment Set table
			ParseNetworkTable();		// Network table
			ParseConveyorTable();		// Conveyor table
			ParseDistanceSetTable();	// Distance Set table
			ParseTransporterTable();	// Transporter table
			ParseStatusExprTable();		// Status Expression table

			// Files below version 559, including those whose version could not be read, have no
			// entity type table, so the next read goes straight to the init section.
			if (DocumentVersion >= PBF_VERSION_ADDEDENTITYTYPE)
				ParseEntityTypeTable();		// Entity Type table
		}

		protected void ParsePictureTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				PictureTableItem item = new PictureTableItem();
				// Only the name of each picture entry is kept.
				item.Name = m_data.ReadString();
				m_initials.Tables.PictureTable.Add(item);
			}
		}

		protected void ParseQueueTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				// Queue, storage and intersection tables keep only name strings in file order, so
				// a name's list index is its position in the file.
				m_initials.Tables.QueueTable.Add(m_data.ReadString());
			}
		}

		protected void ParseStorageTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				m_initials.Tables.StorageTable.Add(m_data.ReadString());
			}
		}

		protected void ParseResourceTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				ResourceTableItem item = new ResourceTableItem();
				// NumStates comes before the name and gives how many index/name pairs follow it. A
				// count of zero or less leaves CustomStates empty.
				item.NumStates = m_data.ReadInt();
				item.Name = m_data.ReadString();

				item.CustomStates = new List<ResourceState>();
				for (int j = 0; j < item.NumStates; j++)
				{
					ResourceState state = new ResourceState();
					state.Index = m_data.ReadInt();
					state.Name = m_data.ReadString();
					item.CustomStates.Add(state);
				}

				m_initials.Tables.ResourceTable.Add(item);
			}
		}

		protected void ParseStationTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				StationTableItem item = new StationTableItem();
				item.Name = m_data.ReadString();
				m_initials.Tables.StationTable.Add(item);
			}
		}

		protected void ParseIntersectionTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				m_initials.Tables.IntersectionTable.Add(m_data.ReadString());
			}
		}

		protected void ParseNetworkLinkTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				NetworkLinkTableItem item = new NetworkLinkTableItem();
				// The two intersection numbers are read in begin, end order before the name.
				item.BegIntx = m_data.ReadInt();
				item.EndIntx = m_data.ReadInt();
				item.Name = m_data.ReadString();
				m_initials.Tables.NetworkLinkTable.Add(item);
			}
		}

		protected void ParseSegmentSetTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				SegmentSetTableItem item = new SegmentSetTableItem();
				// NumSegments segments follow the set's name. Each segment is three ints, read as
				// begin, end and length, then a string that is read and dropped.
				item.NumSegments = m_data.ReadInt();
				item.Cyclic      = m_data.ReadInt();
				item.Name        = m_data.ReadString();

				item.Segments = new List<SegmentLinkItem>();
				for (int j = 0; j < item.NumSegments; j++)
				{
					SegmentLinkItem link = new SegmentLinkItem();
					link.BegStation = m_data.ReadInt();
					link.EndStation = m_data.ReadInt();
					link.Length     = m_data.ReadInt();
					m_data.ReadString();
					item.Segments.Add(link);
				}

				m_initials.Tables.SegmentSetTable.Add(item);
			}
		}

		protected void ParseNetworkTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				NetworkTableItem item = new NetworkTableItem();
				// Each of the NumLinkTuples tuples is two ints, read as first and last link, then
				// a dropped string.
				item.NumLinkTuples = m_data.ReadInt();
				item.Name          = m_data.ReadString();

				item.LinkTuples = new List<NetworkLinkTuple>();
				for (int j = 0; j < item.NumLinkTuples; j++)
				{
					NetworkLinkTuple tuple = new NetworkLinkTuple();
					tuple.FirstLinkNum = m_data.ReadInt();
					tuple.LastLinkNum  = m_data.ReadInt();
					m_data.ReadString();
					item.LinkTuples.Add(tuple);
				}

				m_initials.Tables.NetworkTable.Add(item);
			}
		}

		protected void ParseConveyorTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				ConveyorTableItem item = default(ConveyorTableItem);
                // Only the segment set number and the name are stored.
                item.SegmentSetNum = m_data.ReadInt();
 				item.Name = m_data.ReadString();
				m_initials.Tables.ConveyorTable.Add(item);
			}
		}

		protected void ParseDistanceSetTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				DistanceSetTableItem item = new DistanceSetTableItem();
				// Same layout as a segment set entry: three ints and a dropped string per
				// distance.
				item.NumDistances = m_data.ReadInt();
				item.Name = m_data.ReadString();

				item.Distances = new List<DistanceSetStationInfo>();
				for (int j = 0; j < item.NumDistances; j++)
				{
					DistanceSetStationInfo info = new DistanceSetStationInfo();
					info.BegStation = m_data.ReadInt();
					info.EndStation = m_data.ReadInt();
					info.Length = m_data.ReadInt();
					m_data.ReadString();
					item.Distances.Add(info);
				}

				m_initials.Tables.DistanceSetTable.Add(item);
			}
		}

		protected void ParseTransporterTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();

				TransporterTableItem item = new TransporterTableItem();
				// Three ints, read as MapType, MapId and NumUnits, come before the name; none of
				// them is interpreted here.
				item.MapType  = m_data.ReadInt();
				item.MapId    = m_data.ReadInt();
				item.NumUnits = m_data.ReadInt();
				item.Name     = m_data.ReadString();
				m_initials.Tables.TransporterTable.Add(item);
			}
		}

		protected void ParseStatusExprTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				// C# evaluates arguments left to right, so the first int read becomes the key's
				// first constructor argument.
				StatusExprTableKey key = new StatusExprTableKey(m_data.ReadInt(), m_data.ReadInt());
				StatusExprTableItem item = new StatusExprTableItem();

				// One line is read and dropped between the key and the name and expression
				// strings.
				m_data.ReadLine();
				item.Name = m_data.ReadString();
				item.Expression = m_data.ReadString();

				m_initials.Tables.StatusExprTable.Add(key, item);
			}
		}

		protected void ParseEntityTypeTable()
		{
			int numItems = m_data.ReadInt();
			if (m_data is PbkAscii)
				m_data.ReadString();

			for (int i = 0; i < numItems; i++)
			{
				m_data.ReadInt();
				EntityTypeTableItem item = new EntityTypeTableItem();
				item.Name = m_data.ReadString();
				m_initials.Tables.EntityTypeTable.Add(item);
			}
		}

		protected void ParseInitSection()
		{
			// Skips three lines, then reads events with the document version until a
			// PlaybackMarker, which ends the section and is not stored. An unknown event code
			// gives null, which is not a PlaybackMarker, so a null entry is added and reading goes
			// on.
			m_data.ReadLines(3);

			SmEvent evt;
			int version = DocumentVersion;

			while (!((evt = SmEvent.ParseEvent(m_data, version)) is PlaybackMarker))
			{
				m_initials.Batch.Add(evt);
			}
		}

		protected void ParseBodySection()
		{
			// Skip past event history marker
			m_data.ReadLines(3);

			SmEvent evt;
			int version = DocumentVersion;

			// Same loop as ParseInitSection, but it fills BodyEvents. The marker that ends the
			// init section is followed by the three lines skipped above.
			while (!((evt = SmEvent.ParseEvent(m_data, version)) is PlaybackMarker))
			{
				m_bodyEvents.Add(evt);
			}
		}

		#endregion Methods
	}
}
