/*
 * Plain data holder for one account record: identifiers, display name, optional last access time,
 * account type and a decimal credit balance, with no behavior.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class AccountEntity
    {
        public Guid APIKey { get; set; }
        public int Account { get; set; }
        public string Name { get; set; }
        public DateTime? LastAccess { get; set; }
        public Guid AccountId { get; set; }
        public AccountType AccountType { get; set; }
        public decimal Credits { get; set; }
    }
}
