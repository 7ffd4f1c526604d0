/*
 * Exposes one static string-to-int map, null until something assigns it.
 */
using System;

internal class IndexTable
{
    internal static System.Collections.Generic.Dictionary<String, int> Entries;
}
