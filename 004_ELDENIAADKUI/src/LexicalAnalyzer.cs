/*
 * Splits an expression string into tokens, one per nextToken call, for a caller that reads
 * lastToken and StateName after each step. Parentheses and '!' are single-character tokens,
 * double-quoted text is a string token, and other words are case-insensitive keywords (AND, OR,
 * TRUE, FALSE, EQUALSTR, INSTR) or names with a prefix such as "STATE." or "SERVICE.". Spaces and
 * commas only separate tokens. The current and previous token and position are kept so
 * previousToken can undo one nextToken call. A word that matches no keyword or prefix throws an
 * exception.
 */
using System;

namespace ELDENIA.ADK.UI
{
	internal class LexicalAnalyzer
	{
		internal enum Token
		{
			t_undefined=0, t_true, t_false, t_not, t_and, t_or, t_openb, 
			t_closeb, t_state, t_service, t_toolwindow, t_management, 
			t_command, t_string, t_equalStr, t_inStr, t_EOF
		};
		private string parsedstr;		// string being parsed
		private	int	position;			// position in string

		/// <summary>
		/// Position as it was before the latest nextToken call, restored by previousToken together
		/// with ptoken.
		/// </summary>
		private int pposition;

		private Token	token;			// current token
		private Token   ptoken;			// previous token

		/// <summary>
		/// Text of the latest quoted string or prefixed name; bracket and keyword tokens leave it
		/// unchanged, so it may still hold an earlier value.
		/// </summary>
		private string statestr = "";

		private ExpressionChecker _evaluator;

		/// <summary>
		/// States string that is eing evaluated lexically
		/// </summary>
		internal string Expression
		{
			get
			{
				return parsedstr;
			}
		}

		/// <summary>
		/// States current position in the lexical scanner
		/// </summary>
		internal int Position
		{
			get
			{
				return position;
			}
		}

		/// <summary>
		/// Defualt constructor
		/// </summary>
		/// <param name="stringToParse">Excodable statement that is to lexically 
		/// parsed into tokens
		/// </param>
		public LexicalAnalyzer(string stringToParse) : this(stringToParse, null)
		{
		}


		/// <summary>
		/// Constructor additional parameters
		/// </summary>
		/// <param name="stringToParse">Excodable statement that is to lexically 
		/// parsed into tokens
		/// </param>
		public LexicalAnalyzer(string stringToParse,ExpressionChecker evaluator)
		{
			_evaluator = evaluator;

			parsedstr = stringToParse;

			position = 0;
			token = Token.t_undefined;
			ptoken = Token.t_undefined;

		}


		/// <summary>
		/// State name
		/// </summary>
		public string StateName
		{
			get
			{
				return statestr;
			}
		}


		/// <summary>
		/// Separators after each token are skipped at once, so this turns false right after the
		/// last token is read, even before t_EOF is set.
		/// </summary>
		public bool isNextToken()
		{
			return ((token != Token.t_EOF)  && (position < parsedstr.Length));
		}

		public Token lastToken
		{
			get
			{
				return token;
			}
		}

		/// <summary>
		/// Undoes just one step: calling it twice gives the same state, and statestr is not
		/// restored.
		/// </summary>
		public void previousToken()
		{
			token = ptoken;
			position = pposition;
		}

		public void nextToken()
		{
			// first make a copy of the current state

			ptoken = token;
			pposition = position;

			// now move to the next state
			if (position < parsedstr.Length)
			{
				token = Token.t_undefined;
				string s="";

				// ignore spaces and commas

				if (position < parsedstr.Length)
				{
					// If only separators remain, the token becomes t_EOF here and nextToken
					// returns.
					while (parsedstr[position].Equals(' ') ||
						parsedstr[position].Equals(','))
					{
						position++;

						if (position >= parsedstr.Length)
						{
							token = Token.t_EOF;
							return;
						}
					}
				}

				if (position < parsedstr.Length)
				{
					// grab next token
					if ((parsedstr[position].Equals('(')) || 
						(parsedstr[position].Equals(')')) ||
						(parsedstr[position].Equals('!')))
					{
						s = Convert.ToString(parsedstr[position]);
						position++;
					}
					else if (parsedstr[position].Equals('\"'))
					{
						position++;
						// Quotes are dropped, so "\"Idle\" and" yields t_string with StateName
						// Idle. With no closing quote the rest of the string is taken and position
						// ends one past the length.
						while ((position < parsedstr.Length) && !parsedstr[position].Equals('\"'))
						{
							s = s + parsedstr[position];
							position++;
						}
						position++;
						statestr = s;
						token = Token.t_string;
						return;
					}
					else
					{
						// A word ends at a space, comma, bracket or '!', but not at a quote, so a
						// quote inside a word stays part of it.
						while (!(parsedstr[position].Equals(' ')) &&
							   !(parsedstr[position].Equals(',')) &&
							   !(parsedstr[position].Equals(')')) &&
							   !(parsedstr[position].Equals('(')) &&
							   !(parsedstr[position].Equals('!')))
						{
							s = s + parsedstr[position];
							position++;

							if (position >= parsedstr.Length)
								break;
						}
					}
				}

				// ignore spaces and comma
				if (position < parsedstr.Length)
				{
					while ((parsedstr[position].Equals(' ') ||
						parsedstr[position].Equals(',')))
					{
						position++;

						if (position >= parsedstr.Length)
							break;
					}
				}

				// Keywords match in any letter case, because each comparison applies ToUpper.
				if (s.Equals("!"))
					token = Token.t_not;
				else if (s.Equals("("))
					token = Token.t_openb;
				else if (s.Equals(")"))
					token = Token.t_closeb;
				else if (s.ToUpper().Equals("EQUALSTR"))
					token = Token.t_equalStr;
				else if (s.ToUpper().Equals("INSTR"))
					token = Token.t_inStr;
				else if (s.ToUpper().Equals("OR"))
					token = Token.t_or;
				else if (s.ToUpper().Equals("AND"))
					token = Token.t_and;
				else if (s.ToUpper().Equals("TRUE"))
					token = Token.t_true;
				else if (s.ToUpper().Equals("FALSE"))
					token = Token.t_false;
				else if (s.Length == 0)
					token = Token.t_EOF;
				else
				{
					statestr = s;
					// Only the prefix is checked, in any case, and StateName keeps the full text:
					// "State.Running" gives t_state with StateName "State.Running".
					if ((s.Length >= 6) && (s.Substring(0,6).ToUpper().Equals("STATE.")))
						token = Token.t_state;
					else if ((s.Length >= 8) && (s.Substring(0,8).ToUpper().Equals("SERVICE.")))
						token = Token.t_service;
					else if ((s.Length >= 8) && (s.Substring(0,8).ToUpper().Equals("COMMAND.")))
						token = Token.t_command;
					else if ((s.Length >= 11) && (s.Substring(0,11).ToUpper().Equals("TOOLWINDOW.")))
						token = Token.t_toolwindow;
					else if ((s.Length >= 11) && (s.Substring(0,11).ToUpper().Equals("MANAGEMENT.")))
						token = Token.t_management;
					else
					{
						// The reported Position is after the bad word and any separators that
						// follow it.
						throw new Exception("Evaluation of expression '" + Expression + "' failed " +
							"at position " + Position + ". Invalid keyword '" 
							+ s + "' detected");

					}
				}
			}
			else
				token = Token.t_EOF;
		}
	}
}
