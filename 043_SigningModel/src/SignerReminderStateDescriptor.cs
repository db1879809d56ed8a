/*
 * Pairs a signer id with a flag saying whether that signer's reminders are paused.
 */
using System;

namespace SigningModel
{
    public class SignerReminderStateDescriptor
    {
        public Guid SignerId { get; set; }
        public bool ReminderPaused { get; set; }
    }
}
