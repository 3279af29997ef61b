/*
 * Delegate types that route user messages and per-source error reports.
 */
using FlatFileLibrary.DataSources;

namespace FlaFi
{
    internal delegate void NotifyUserSub(string message);
    internal delegate void SpoolErrorsSub(FlatFileLibrary.DataSources.DataSource file);
}
