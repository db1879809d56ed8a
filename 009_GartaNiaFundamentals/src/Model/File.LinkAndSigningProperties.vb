Namespace Model
    Partial Public Class File

        ''' <summary>The link target when the file stands for a linked item (empty when it does not).</summary>
        Public Property Link As String

        ''' <summary>The kind of link Link holds.</summary>
        Public Property LinkType As Enums.LinkType

        ''' <summary>Whether the file's icon is shown in grey tone; set by the loader that knows it.</summary>
        Public Property ShowIconInGreyTone As Boolean

        ''' <summary>
        ''' The signing that certifies the file. A file itself carries no signed version, so this
        ''' stays No unless a loader sets it.
        ''' </summary>
        Public Property CertifiedBySigning As SigningEnums.SigningType = SigningEnums.SigningType.No

    End Class
End Namespace
