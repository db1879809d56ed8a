/*
 * Data holder for one credit transaction tied to an account and optionally to an envelope, plus
 * shared constants for credit amounts and a per-SMS price.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class AccountTransactionEntity
    {
        public const Int32 FREE_CREDITS_AMOUNT = 10;
        public const Double BUSINESS_PLAN_DEFAULT_CREDITS_AMOUNT = 500;
        public const Double PRICE_PER_SMS = 0.25;

        public Int32 TransactionId { get; set; }
        public Guid AccountId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public DateTime TransactionDateTime { get; set; }
        public TransactionType TransactionType { get; set; }
        public string Sender { get; set; }
        public string TransactionText { get; set; }
        /// <summary>
        /// Credits is a Double here, unlike the decimal balance on AccountEntity, so moving values
        /// between the two needs an explicit conversion.
        /// </summary>
        public Double Credits { get; set; }
    }
}
