/*
 * Data holder for one debug log row: an id, a log type, an optional timestamp, text and an integer
 * entry count.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class DebugLogEntity
    {
        public int LogEntryId { get; set; }
        public DebugLogType LogType { get; set; }
        public DateTime? LogDateTime { get; set; }
        public string LogText { get; set; }
        public int EntryCount { get; set; }
    }
}
