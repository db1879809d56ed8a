' Reads image rules from the offline cache file imageRule.xml when it exists, and otherwise from
' SharedOnlineProvider. Every write goes online only. Save and SaveList call ClearCashe before
' going online, while Delete calls it afterwards. Each write throws NotImplementedException when
' no online provider is attached. LoadById is built on LoadAll and filters the list in memory.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Offline
    Public Class ImageRule
        Inherits GartaNia.Fundamentals.Model.Providers.ImageMetadata.ImageRule

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return System.IO.Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "imageRule.xml")
            End Get
        End Property

        Public Overrides Function Save(imageRule As Model.ImageMetadata.ImageRule) As Integer
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.ClearCashe()
                Return Me.SharedOnlineProvider.ImageRule.Save(imageRule)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
        End Function

        ''' <summary>
        ''' Saves a list of image rules.
        ''' </summary>
        ''' <param name="imageRules">List of image rules.</param>
        Public Overrides Sub SaveList(imageRules As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule))
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.ClearCashe()
                Me.SharedOnlineProvider.ImageRule.SaveList(imageRules)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveList method for this object type")
            End If
        End Sub

        Public Overrides Sub Delete(imageRuleId As Integer)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.SharedOnlineProvider.ImageRule.Delete(imageRuleId)
                ' Unlike Save and SaveList, ClearCashe runs only after the online delete returns,
                ' so it is skipped if that call throws.
                Me.ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule)
            ' An existing cache file is used exclusively: if it yields an empty string the result
            ' is Nothing, with no online fallback.
            If Me.IsOfflineExists() Then
                Dim xmlString = Me.LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then
                    ' Items are parsed with this offline provider's ImageRule as their provider
                    ' argument.
                    Return GartaNiaObjectList(Of Model.ImageMetadata.ImageRule).FromXmlString(Me.OfflineProvider.ImageRule, xmlString)
                End If
            Else
                If Not Me.SharedOnlineProvider Is Nothing Then
                    Return Me.SharedOnlineProvider.ImageRule.LoadAll
                End If
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(imageRuleId As Integer) As Model.ImageMetadata.ImageRule
            ' Loads the full list on each call and scans it with LINQ; FirstOrDefault gives the
            ' first match in list order, or Nothing when none matches.
            Dim collection = Me.LoadAll
            ' An absent or empty list returns Nothing without running the query.
            If Not collection Is Nothing AndAlso collection.Count > 0 Then
                Return collection.Where(Function(o) o.ImageMetadataType = imageRuleId).FirstOrDefault
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
