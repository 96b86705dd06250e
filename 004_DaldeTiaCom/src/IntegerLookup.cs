/*
 * Holds one shared string-to-int map; Entries stays null until assigned.
 */
using System.Collections.Generic;

internal class IntegerLookup
{
    internal static Dictionary<string, int> Entries;
}
