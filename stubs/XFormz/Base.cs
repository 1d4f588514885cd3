// Stand-in for XFormz's step base: a step takes the pipeline's document and gives the next one; the last step
// writes its result to the pipeline's output.
using System;
using System.IO;
using System.Reflection;
using System.Xml;

namespace XFormz
{
	public abstract class Base
	{
		public static Stream GetResourceStreamFromName(Assembly asm, string name)
		{
			Stream s = asm.GetManifestResourceStream(name);
			if (s == null)
				throw new ArgumentException("No resource " + name + " in " + asm.GetName().Name);
			return s;
		}

		internal abstract XmlDocument Apply(XmlDocument doc);

		internal virtual void Write(XmlDocument doc, Stream output)
		{
			Apply(doc).Save(output);
		}
	}
}
