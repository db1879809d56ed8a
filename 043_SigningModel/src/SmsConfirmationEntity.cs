/*
 * Records one PIN confirmation for a signer: login type, code, creation time, source IP address,
 * last attempt time and attempt count.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class SmsConfirmationEntity
    {
        public Int32 SmsConfirmationId { get; set; }
        public Guid SignerId { get; set; }
        public SigningPortalLoginType Type { get; set; }
        public string PinCode { get; set; }
        public DateTime? Created { get; set; }
        public string IpAddress { get; set; }
        public DateTime? LastTried { get; set; }
        public int TryCount { get; set; }
    }
}
