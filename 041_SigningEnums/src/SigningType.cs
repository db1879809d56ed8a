/*
 * Signing methods with many alias names; each alias shares its target's value instead of adding a
 * new one.
 */
namespace SigningEnums
{
    public enum SigningType
    {
        /// <summary>
        /// Negative sentinels: Unknown, NotSet, None and NotSpecified all equal NotDefined at -1,
        /// and NotLoaded equals -2.
        /// </summary>
        NotLoadedYet = -2,
        NotDefined = -1,
        Electronic = 0,
        MitID = 1,
        BankId = 2,
        SigningForm = 3,

        // Further members that callers use, numbered after the last value in order of first use.
        DocumentSigning = 4,
        /// <summary>
        /// Aliases such as NemId and DigitalNemId share MitID's 1, so ToString on that value may
        /// return any of these names.
        /// </summary>
        NemId = MitID,
        BulkSigning = 5,
        Personal = Electronic,
        BulkOverviewSigning = 6,
        No = 7,
        DigitalNemId = MitID,
        Unknown = NotDefined,
        NotSet = NotDefined,
        /// <summary>
        /// Basic through Simple take fresh values 8 to 17, set explicitly between the aliases.
        /// </summary>
        Basic = 8,
        Advanced = 9,
        BasicAndAdvanced = 10,
        Digital = 11,
        None = NotDefined,
        SimpleElectronic = 12,
        NoSigning = 13,
        NotLoaded = NotLoadedYet,
        SigningByPassword = 14,
        SigningBySecurityLevel = 15,
        NotSpecified = NotDefined,
        Qualified = 16,
        Simple = 17
    }
}
