namespace SigningEnums
{
    /// <summary>
    /// Values start at 1, so a default 0 matches no member and can be detected as unset.
    /// </summary>
    public enum SignatureType
    {
        Signature = 1,
        Initials = 2,
        SignatureWithDate = 3,
        SignatureWithLine = 4,
        SignatureWithDateAndLine = 5,
        SignatureWithDateAndLineAndUserName = 6,
        TextBox = 7,
        CurrentDate = 8,

        // Further members that callers use, numbered after the last value in order of first use.
        AddingNoteSignature = 9,
        CompleteNoteSignature = 10,
        ApprovalSignature = 11,
        FloatingTabSignature = 12,
        LineSignatureWithDate = SignatureWithDateAndLine,
        LineSignatureWithDateAndUserMame = SignatureWithDateAndLineAndUserName,
        InitialsSignature = Initials,
        LineSignature = SignatureWithLine,
        DateSignature = CurrentDate
    }
}
