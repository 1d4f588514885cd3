using System;
using System.Collections;


namespace SolviTo.WFCU.Utility
{


	/// <summary>
	/// Summary description for Switches.
	/// </summary>
	public class SwitchFactory : SortedList
	{
		public enum ErrorEnum
		{	NoError,
			EmptyArgumentArray, 
			EmptySwitchArray,
			BadSwitchOrder,
			BadSwitch,
			MalFormedSwitch,
			DuplicateSwitch,
			MissingRequiredArgumentInSwitch,
			ConflictingSwitches,
			UnreachableRequiredSwitches

		}

		//members
		string m_sPossible;
		string m_sArgRequired;
		string m_sNoWhiteSpace;

        /// <summary>
        /// Every argument must start with this string. The switch letter is always the character at
        /// index 1.
        /// </summary>
        string m_sFlag = "-"; // Sets the default dash to our standard but allows to be changed.

		//public members
		//members for parsing errors
		public ErrorEnum m_eError;

		//properties

		public string PossibleSwitches
		{
			get{return m_sPossible;}
			set{m_sPossible = value;}
		}
		public string ArgRequiredSwitches
		{
			get{return m_sArgRequired;}
			set{m_sArgRequired = value;}
		}
		public string NoWhiteSpaceSwitches
		{
			get{return m_sNoWhiteSpace;}
			set{m_sNoWhiteSpace = value;}
		}
		public string SwitchFlag
		{
			get{return m_sFlag;}
			set{m_sFlag = value;}
		}

		public ErrorEnum LastError
		{
			get{return m_eError;}
		}

		public string LastErrorString
		{
			get{return m_eError.ToString("G");}
		}


		public SwitchFactory() : this(string.Empty, string.Empty, string.Empty)	{}

		public SwitchFactory(string sP) : this(sP, string.Empty, string.Empty) {}
		public SwitchFactory(string sP, string sNW) : this(sP, sNW, string.Empty) {}
		/// <summary>
		/// Each string lists switch letters, one character each. Lookups are case-sensitive, but
		/// keys are stored upper-cased.
		/// </summary>
		public SwitchFactory(string sP, string sNW, string sAR)
		{
			m_sPossible = sP;
			m_sArgRequired = sAR;
			m_sNoWhiteSpace = sNW;
		}


		#region C# Conversion - Methods




		/// <summary>
		/// Rebuilds the list from the arguments. Keys are upper-cased switch letters and values are
		/// their arguments, or "" when there is none. Parsing continues past bad arguments so that
		/// each one is logged. Returns true only when nothing failed.
		/// </summary>
		public bool BuildSwitches(string[] saS)
		{
			Clear();

			//pointer to error management
			EventMgr mgr = EventMgr.GlobalInstance;

			//declarations
			bool bDone = false;
			bool bBad = false;
			bool bErr = false;
			bool bRetVal = false;

			//first, build a catch-all error reporting variable
			m_eError = ErrorEnum.EmptySwitchArray;

			//first thing to do is pull in any empty switch lists
			bDone = (m_sPossible.Length == 0);

			// With no possible switches, parsing stops with EmptySwitchArray and returns false. An
			// empty argument array with a non-empty list returns true and adds nothing.
			if (bDone)
				mgr.RecordEvent("ERR_OPTIONS_NOPOS", WFCUEventType.ERROR);
	

			if (!bDone)
			{
				//if there is a required switch list...
				if (m_sArgRequired.Length > 0)
				{
					//assume required switches do not exist in possibles
					m_eError = ErrorEnum.UnreachableRequiredSwitches;

					//build list of each required arg to make...
				
					//...checking each switch...
					for (int j = 0; !bDone && j < m_sArgRequired.Length; j++)
					{
						//...assert the required switch is indeed in possible listing
						bDone = (-1 == m_sPossible.IndexOf((char) m_sArgRequired[j]));
						// Each switch that needs an argument must also be in PossibleSwitches,
						// otherwise parsing stops. The check does not require the switch to appear
						// on the command line.
						if (bDone)
						{
							mgr.RecordEvent("ERR_OPTIONS_REQARGNOTPOS", WFCUEventType.ERROR, m_sArgRequired[j]);
						}
					}

				}

				int i;
				int sLen = saS.Length;
				//start at 0 so we get all the options, even the first
				i = 0;
				// Only the setup checks set bDone. Errors in single arguments set bErr and parsing
				// moves on.
				while (!bDone && i < sLen)
				{
					//first assert that the switch is not spurious, and it is correctly flagged
					bBad = (!saS[i].StartsWith(m_sFlag) || !(saS[i].Length > 1));
					if (bBad)
					{
						bErr = true;
						m_eError = ErrorEnum.MalFormedSwitch;

						if (!saS[i].StartsWith(m_sFlag))
							mgr.RecordEvent("ERR_OPTIONS_NOFLAG", WFCUEventType.ERROR, saS[i]);
						else
							mgr.RecordEvent("ERR_OPTIONS_NOSWITCH", WFCUEventType.ERROR, saS[i]);

						//move on the next switch
						i++;
					}// End If -  Crappy switch on the command line
					else
					{
						//get the index of the possible switch - obviously not -1
						int nIdx = m_sPossible.IndexOf(saS[i][1]);
						bBad = (-1 == nIdx);

						//and assert that the switch is among the possible
						if (bBad)
						{
							bErr = true;
							m_eError = ErrorEnum.BadSwitch;

							//raise error, inc counter, and continue
							mgr.RecordEvent("ERR_OPTIONS_NOTPOS", WFCUEventType.ERROR, saS[i]);
							i++;
						} // End If - Good switch not on the command line
						else
						{
							//otherwise, initialize parsing variables
							string sArg = string.Empty;
							string skey = saS[i].Substring(1,1);
							
							//see, if the possible options has a forced argument, and if so if there's white space between them. Eg /P 25 vs /P25
							int nArg = m_sArgRequired.IndexOf(saS[i][1]);
							if (nArg != -1 )
							{	
								//only pull in the arg IF there is in fact one to get...
								
								int nNoSpace = m_sNoWhiteSpace.IndexOf(saS[i][1]);
								if (nNoSpace == -1) // If the Switch doesn't allow no space arguments.
								{
									// The argument is the next element. When the switch is last,
									// sArg stays empty and MissingRequiredArgumentInSwitch is raised.
									if (i + 1 < sLen)
									{	
										//...move on to check
										i++;

										//...if it looks like a flagged switch..
										sArg = saS[i];

										//...flag error and iterate beyond the duplicated switch
										m_eError = ErrorEnum.BadSwitchOrder;
										// A following flagged item is still consumed as the
										// argument and logged. It is never parsed as a switch, so
										// in "-P -x" the "-x" is skipped.
										bBad = sArg.StartsWith(m_sFlag);
										if (bBad)
										{
											mgr.RecordEvent("ERR_OPTIONS_NOARG", WFCUEventType.ERROR, saS[i-1]);
											bErr = true;
										}
									}
									else
									{
										m_eError = ErrorEnum.MissingRequiredArgumentInSwitch;
										mgr.RecordEvent("ERR_OPTIONS_NOARG", WFCUEventType.ERROR, saS[i]);
										bErr = true;
									}
								}
								else // Well if the arg to the switch is always configured to cuddle the switch....
								{
									// "-P25" gives key "P" with argument "25", while a bare "-P"
									// is an error.
									if(saS[i].Length < 3)
									{
										//trying cuddling an argument with no options after the switch, 
										//or we aren't allowing this switch to cuddle....

										mgr.RecordEvent("ERR_OPTIONS_NOARG", WFCUEventType.ERROR, saS[i]);
										
										bErr = true;
									}
									else
									{
										// This takes out the first two chars (switch and dash) and drops the 
										// arg into sArg

										sArg = saS[i].Substring(2, (saS[i].Length - 2));
									}


								}
							}// End If there was an argument to deal with
					
							//finally assert that we haven't already done this switch
							m_eError = ErrorEnum.DuplicateSwitch;
							// "-a -A" both map to key "A", so the second is flagged as
							// DuplicateSwitch.
							bBad = ContainsKey(skey.ToUpper());
							if (!bBad)
							{
								//toggle to upper for case consistancy in parsing
								Add(skey.ToUpper(), sArg);
							} // End If
							else
							{
								//too bad, assert the error and try to move on
								bErr = true;
								mgr.RecordEvent("ERR_OPTIONS_DUPLICATE", WFCUEventType.ERROR, saS[i-1]);
							}
					
							//move on
							i++;
						}// End If - Catch (possible -p) switches, recall that they merely produce an index of -1 instead of throwing an exception (C++ version)
					}//End If - Otherwise the switch contains a dash
				}//End While
			}//End If

			//and finally finish up error determination
			if (!bDone && !bErr)
				m_eError = ErrorEnum.NoError;

			//if no error was found, just return true
			bRetVal = !bDone && !bErr;
			// LastError is NoError only when true is returned.
			return bRetVal;
		}
		#endregion
	}
}
