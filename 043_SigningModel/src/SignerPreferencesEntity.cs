/*
 * Holds one signer's stored preferences, such as email, language, last access and nullable yes/no
 * flags, and can produce a copy of itself.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class SignerPreferencesEntity
    {
        public SignerPreferencesEntity()
        {
        }

        public string Email { get; set; }
        public LanguageType Language { get; set; }
        public DateTime? LastAccess { get; set; }
        public bool? EverCompleted { get; set; }
        public bool? EverCompletedApproval { get; set; }
        public Guid SignerPreferenceId { get; set; }
        public bool? RememberSignature { get; set; }
        public bool? EverCompletedWSME { get; set; }
        public bool? EverCompletedWSMELimited { get; set; }
        public bool? EverCompletedNemIdSigning { get; set; }

        /// <summary>
        /// MemberwiseClone makes a shallow copy; every field here is a string, Guid, enum or
        /// nullable value, so the copy shares only the immutable Email string.
        /// </summary>
        public SignerPreferencesEntity Clone()
        {
            return MemberwiseClone() as SignerPreferencesEntity;
        }
    }
}
