/*
 * Exception type with a default constructor and a message constructor.
 */
using System;

namespace TorvaZa.SolviTo.FTActivationBoost
{
class SearchPathSyncException : Exception
{
	public SearchPathSyncException() { }
	public SearchPathSyncException(string message) : base(message) { }
}
}
