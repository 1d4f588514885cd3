// Stand-in for the log item of the diagnostics COM interop assembly. A record is one line of tab-separated
// fields: UTC time, severity, audience, node, provider, user, message ID, text, arguments, stack, solution.
// The log manager appends such lines to its log file; the log service stand-in sends them as bytes.
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace WelraRix.SolviTo.Diagnostics.PIA
{
	public interface RNADiagnosticLogItem
	{
	}

	public interface IRNADiagnosticLogItemEx : RNADiagnosticLogItem
	{
		void GetParam(string strName, out object val);
	}

	public class RNADiagnosticLogItemClass : IRNADiagnosticLogItemEx, IPersistStreamInit
	{
		public DateTime Time;
		public RNADiagSeverity Severity;
		public RNADiagAudience Audience;
		public string Node, Provider, User, Text, Stack, Solution;
		public int MsgID;
		public object[] Args = new object[0];

		public void GetParam(string strName, out object val)
		{
			switch (strName.ToLowerInvariant())
			{
				case "datetime": val = Time; break;
				case "severity": val = Severity; break;
				case "audience": val = Audience; break;
				case "node": val = Node; break;
				case "provider": val = Provider; break;
				case "user": val = User; break;
				case "msgid": val = MsgID; break;
				case "text": val = Text; break;
				case "args": val = Args; break;
				case "stack": val = Stack; break;
				case "solution": val = Solution; break;
				default: throw new COMException("Unknown parameter " + strName, unchecked((int)0x80070057));
			}
		}

		public void Load(IStream pstm)
		{
			byte[] buf = new byte[4096];
			System.IO.MemoryStream ms = new System.IO.MemoryStream();
			IntPtr pcb = Marshal.AllocHGlobal(4);
			try
			{
				for (;;)
				{
					Marshal.WriteInt32(pcb, 0);
					pstm.Read(buf, buf.Length, pcb);
					int n = Marshal.ReadInt32(pcb);
					if (n <= 0)
						break;
					ms.Write(buf, 0, n);
				}
			}
			finally
			{
				Marshal.FreeHGlobal(pcb);
			}
			FromLine(Encoding.UTF8.GetString(ms.ToArray()));
		}

		/// <summary>The record as one line of the log file.</summary>
		public string ToLine()
		{
			string[] args = new string[Args.Length];
			for (int i = 0; i < Args.Length; i++)
			{
				object a = Args[i];
				if (a == null || a is System.Reflection.Missing)
					args[i] = "";
				else if (a is DateTime)
					args[i] = "t" + ((DateTime)a).ToString("o", CultureInfo.InvariantCulture);
				else if (a is IConvertible && !(a is string) && !(a is char) && !(a is bool))
					args[i] = "n" + Convert.ToDouble(a, CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture);
				else
					args[i] = "s" + Convert.ToString(a, CultureInfo.InvariantCulture);
			}
			return string.Join("\t", new string[] {
				Time.ToString("o", CultureInfo.InvariantCulture), ((int)Severity).ToString(), ((int)Audience).ToString(),
				Escape(Node), Escape(Provider), Escape(User), MsgID.ToString(CultureInfo.InvariantCulture), Escape(Text),
				Escape(string.Join("\u001f", args)), Escape(Stack), Escape(Solution) });
		}

		/// <summary>Reads a record written by ToLine.</summary>
		public void FromLine(string line)
		{
			string[] f = line.TrimEnd('\r', '\n').Split('\t');
			if (f.Length < 11)
				throw new FormatException("Not a diagnostics record: " + line);
			Time = DateTime.Parse(f[0], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
			Severity = (RNADiagSeverity)int.Parse(f[1], CultureInfo.InvariantCulture);
			Audience = (RNADiagAudience)int.Parse(f[2], CultureInfo.InvariantCulture);
			Node = Unescape(f[3]);
			Provider = Unescape(f[4]);
			User = Unescape(f[5]);
			MsgID = int.Parse(f[6], CultureInfo.InvariantCulture);
			Text = Unescape(f[7]);
			string a = Unescape(f[8]);
			string[] parts = a.Length == 0 ? new string[0] : a.Split('\u001f');
			Args = new object[parts.Length];
			for (int i = 0; i < parts.Length; i++)
			{
				string p = parts[i];
				if (p.Length == 0)
					Args[i] = null;
				else if (p[0] == 't')
					Args[i] = DateTime.Parse(p.Substring(1), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
				else if (p[0] == 'n')
					Args[i] = double.Parse(p.Substring(1), CultureInfo.InvariantCulture);
				else
					Args[i] = p.Substring(1);
			}
			Stack = Unescape(f[9]);
			Solution = Unescape(f[10]);
		}

		static string Escape(string s)
		{
			if (s == null)
				return "";
			return s.Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\r", "\\r").Replace("\n", "\\n");
		}

		static string Unescape(string s)
		{
			StringBuilder sb = new StringBuilder(s.Length);
			for (int i = 0; i < s.Length; i++)
			{
				char c = s[i];
				if (c == '\\' && i + 1 < s.Length)
				{
					char n = s[++i];
					sb.Append(n == 't' ? '\t' : n == 'r' ? '\r' : n == 'n' ? '\n' : n);
				}
				else
					sb.Append(c);
			}
			return sb.ToString();
		}
	}
}
