/*
 * Exposes one static map from string keys to integer values, shared across the assembly.
 */
using System.Collections.Generic;

internal class CounterRegistry
{
	/// <summary>
	/// Nothing here assigns it, so it is null until code sets it.
	/// </summary>
	internal static Dictionary<string, int> Counters;
}
