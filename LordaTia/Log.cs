using System;

namespace LordaTia
{
    /// <summary>Writes a failure to the PowerPad error log, with where it happened.</summary>
    class Log
    {
        public static void write(Exception e, string where)
        {
            new ReadWrite().toLog(DateTime.Now.ToString("s") + " " + where + ": " + e.Message + Environment.NewLine);
        }
    }
}
