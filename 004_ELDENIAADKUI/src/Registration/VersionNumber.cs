using System;


namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Holds four numbers in form Major.Minor.Build.Revision and maximum value of each number
	/// can be unlimited. Negative numbers mean wildcard and can be only placed on the right
	/// hand side of the number chain.
	/// </summary>
	public struct VersionNumber
	{
		private int m_Major;
		private int m_Minor;
		private int m_Build;
		private int m_Revision;

		/// <summary>
		/// Creates a new VersionNumber instance from the string. Numbers are separated by dot and
		/// between the dots any number, negative number or nothing can be written (the number will be
		/// then skipped to be negative).
		/// </summary>
		/// <param name="version">String with version number written in form #.#.#.#, where # can
		/// be any positive number, negative number or nothing.</param>
		public VersionNumber(string version)
		{
			// Any part not parsed stays at -1, so "" or null gives the all-wildcard version "*".
			int[] numbers = {-1, -1, -1, -1};

			if (version != null && version != "")
			{
				// At most four parts are produced. For "1.2.3.4.5" the last part is "4.5", which
				// fails to convert and leaves the revision at -1.
				string[] versions = version.Split(new char[] {'.'}, 4);
				int counter = -1;

				foreach (string i in versions)
				{
					try
					{
						// The counter is advanced before the conversion, so a part that fails to
						// parse still uses up its position. "1..3" gives 1, -1, 3, -1.
						counter++;
						numbers[counter] = Convert.ToInt32(i);
					}
					catch
					{
						// A part that cannot be parsed is treated as a wildcard, and the following
						// parts are still read.
						continue;
					}
					// A negative value stops parsing, so every later position stays a wildcard.
					// "1.-1.5" gives 1, -1, -1, -1.
					if (numbers[counter] < 0) break;
				}
			}

			m_Major = numbers[0];
			m_Minor = numbers[1];
			m_Build = numbers[2];
			m_Revision = numbers[3];
		}

		/// <summary>
		/// Creates a new VersionNumber instance from the given numbers
		/// </summary>
		/// <param name="major">Major number</param>
		/// <param name="minor">Minor number</param>
		/// <param name="build">Build number</param>
		/// <param name="revision">Revision number</param>
		public VersionNumber(int major, int minor, int build, int revision)
		{
			m_Major = major;
			m_Minor = minor;
			m_Build = build;
			m_Revision = revision;
		}

		/// <summary/>
		public int MajorNumber
		{
			get { return m_Major; }
		}

		/// <summary/>
		public int MinorNumber
		{ 
			get { return m_Minor; }
		}

		/// <summary/>
		public int BuildNumber
		{
			get { return m_Build; }
		}

		/// <summary/>
		public int RevisionNumber
		{
			get { return m_Revision; }
		}

		/// <summary>
		/// How many valid numbers this instance contains (major, minor, build, revision: 0, 1, 2, 3, 4). Non-valid
		/// numbers mean the wildcards.
		/// </summary>
		public int ValidDigit
		{
			get
			{
				// The count stops at the first wildcard, so a number after a wildcard made with
				// the int constructor is never counted.
				if (m_Major < 0) return 0;
				if (m_Minor < 0) return 1;
				if (m_Build < 0) return 2;
				if (m_Revision < 0) return 3;
				return 4;
			}
		}

		/// <summary>
		/// Checks if the given version number is compatible with this one. If any of them are wildcards, the result is always true.
		/// </summary>
		/// <param name="version">Version to check compatibility with.</param>
		/// <returns>True when numbers are not clashing with each other.</returns>
		public bool IsCompatible(VersionNumber version)
		{
			if (MajorNumber == version.MajorNumber || MajorNumber < 0 || version.MajorNumber < 0)
				if (MinorNumber == version.MinorNumber || MinorNumber < 0 || version.MinorNumber < 0)
					if (BuildNumber == version.BuildNumber || BuildNumber < 0 || version.BuildNumber < 0)
						if (RevisionNumber == version.RevisionNumber || RevisionNumber < 0 || version.RevisionNumber < 0) return true;

			return false;
		}
		
		/// <summary>
		/// Creates a string with number written in form "#.#.#.#" where # can be numbers or *
		/// </summary>
		/// <returns>String representation of number</returns>
		public override string ToString()
		{
			string result = "";

			if (m_Major >= 0)
			{
				result = m_Major + ".";

				if (m_Minor >= 0)
				{
					result += string.Format("{0:00}", m_Minor) + ".";

					if (m_Build >= 0)
					{
						result += string.Format("{0:00}", m_Build) + ".";
						if (m_Revision >= 0) result += string.Format("{0:000}", m_Revision);
						else result += "*";
					}
					else result += "*";
				}
				else result += "*";
			}
			else result = "*";

			return result;
		}

		/// <summary>
		/// For internal purpose
		/// </summary>
		/// <param name="o"></param>
		/// <returns></returns>
		public override bool Equals(object o)
		{
			// The type is compared by full name, so a boxed VersionNumber of any other type never
			// counts as equal.
			if (o != null && o.GetType().FullName == GetType().FullName)
			{
				VersionNumber version = (VersionNumber) o;
				return
					MajorNumber == version.MajorNumber &&
					MinorNumber == version.MinorNumber &&
					BuildNumber == version.BuildNumber &&
					RevisionNumber == version.RevisionNumber;
			}
			return false;
		}

		/// <summary>
		/// For internal purpose
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{
			return m_Major ^ m_Minor ^ m_Build ^ m_Revision;
		}

		/// <summary>
		/// Checks equality of all four numbers.
		/// </summary>
		/// <param name="c1">Version to check with c2 version</param>
		/// <param name="c2">Version to check with c1 version</param>
		/// <returns>True if version numbers are identical, false otherwise</returns>
		public static bool operator ==(VersionNumber c1, VersionNumber c2)
		{
			return
				c1.MajorNumber == c2.MajorNumber &&
				c1.MinorNumber == c2.MinorNumber &&
				c1.BuildNumber == c2.BuildNumber &&
				c1.RevisionNumber == c2.RevisionNumber;
		}

		/// <summary>
		/// Checks inequality of any of the four numbers.
		/// </summary>
		/// <param name="c1">Version to check with c2 version</param>
		/// <param name="c2">Version to check with c1 version</param>
		/// <returns>False if version numbers are identical, true otherwise</returns>
		public static bool operator !=(VersionNumber c1, VersionNumber c2)
		{
			return
				c1.MajorNumber != c2.MajorNumber ||
				c1.MinorNumber != c2.MinorNumber ||
				c1.BuildNumber != c2.BuildNumber ||
				c1.RevisionNumber != c2.RevisionNumber;
		}

		/// <summary>
		/// Checks evolution of the numbers. Negative numbers mean wildcards, which are treated as lowest numbers.
		/// </summary>
		/// <param name="c1"></param>
		/// <param name="c2"></param>
		/// <returns></returns>
		public static bool operator >(VersionNumber c1, VersionNumber c2)
		{
			// Wildcards are stored as negatives, so they compare below any real number. 1.* is
			// less than 1.0.
			if (c1.MajorNumber < c2.MajorNumber) return false;
			if (c1.MajorNumber > c2.MajorNumber) return true;
			if (c1.MinorNumber < c2.MinorNumber) return false;
			if (c1.MinorNumber > c2.MinorNumber) return true;
			if (c1.BuildNumber < c2.BuildNumber) return false;
			if (c1.BuildNumber > c2.BuildNumber) return true;
			// If all four positions are equal, the result is false, so > is strict.
			if (c1.RevisionNumber > c2.RevisionNumber) return true;

			return false;
		}

		/// <summary>
		/// Checks evolution of the numbers. Negative numbers mean wildcards, which are treated as lowest numbers.
		/// </summary>
		/// <param name="c1"></param>
		/// <param name="c2"></param>
		/// <returns></returns>
		public static bool operator >=(VersionNumber c1, VersionNumber c2)
		{
			if (c1.MajorNumber < c2.MajorNumber) return false;
			if (c1.MajorNumber > c2.MajorNumber) return true;
			if (c1.MinorNumber < c2.MinorNumber) return false;
			if (c1.MinorNumber > c2.MinorNumber) return true;
			if (c1.BuildNumber < c2.BuildNumber) return false;
			if (c1.BuildNumber > c2.BuildNumber) return true;
			if (c1.RevisionNumber >= c2.RevisionNumber) return true;

			return false;
		}

		/// <summary>
		/// Checks evolution of the numbers. Negative numbers mean wildcards, which are treated as lowest numbers.
		/// </summary>
		/// <param name="c1"></param>
		/// <param name="c2"></param>
		/// <returns></returns>
		public static bool operator <(VersionNumber c1, VersionNumber c2)
		{
			if (c1.MajorNumber < c2.MajorNumber) return true;
			if (c1.MajorNumber > c2.MajorNumber) return false;
			if (c1.MinorNumber < c2.MinorNumber) return true;
			if (c1.MinorNumber > c2.MinorNumber) return false;
			if (c1.BuildNumber < c2.BuildNumber) return true;
			if (c1.BuildNumber > c2.BuildNumber) return false;
			if (c1.RevisionNumber < c2.RevisionNumber) return true;

			return false;
		}

		/// <summary>
		/// Checks evolution of the numbers. Negative numbers mean wildcards, which are treated as lowest numbers.
		/// </summary>
		/// <param name="c1"></param>
		/// <param name="c2"></param>
		/// <returns></returns>
		public static bool operator <=(VersionNumber c1, VersionNumber c2)
		{
			if (c1.MajorNumber < c2.MajorNumber) return true;
			if (c1.MajorNumber > c2.MajorNumber) return false;
			if (c1.MinorNumber < c2.MinorNumber) return true;
			if (c1.MinorNumber > c2.MinorNumber) return false;
			if (c1.BuildNumber < c2.BuildNumber) return true;
			if (c1.BuildNumber > c2.BuildNumber) return false;
			if (c1.RevisionNumber <= c2.RevisionNumber) return true;

			return false;
		}
		
	}
}
