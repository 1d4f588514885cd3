using System;
using System.Collections.Generic;
using System.IO;

namespace ELDENIA.Arena.UI.Visualization.StreamConversions
{
	/// <summary>
	/// A graphic resource handed to the engine as a stream: the file name it was stored under, its
	/// data, and the files it depends on (textures of a mesh), each again a stream object.
	/// </summary>
	public class CStreamObject
	{
		public string FileName;

		public Stream StreamData;

		public List<CStreamObject> Resources;
	}
}
