/*
 * Holds one activity record: its type, a value string, a details string and an optional date.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class ActivityEntity
    {
        public ActivityType Type { get; set; }
        public string Value { get; set; }
        public string Details { get; set; }
        public DateTime? ActionDate { get; set; }
    }
}
