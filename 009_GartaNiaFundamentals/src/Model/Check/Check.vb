' Wraps a Provider so status checks can run through it. The shared check methods and Create reject
' a null provider, then hand the work to the provider's Check member. The instance holds no data
' of its own, so its XML form holds only what the base class writes, and reading it back only
' verifies the tag name.
Imports System.Xml


Namespace Model.Check

  Public Class Check
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      Return element
    End Function
    Public Shared Overloads Function FromXml(provider As Provider, currentElement As XmlElement) As Check
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      ' The tag must equal the class name "Check", so an element of another type raises an
      ' ArgumentException instead of yielding an empty object.
      If currentElement.Name <> GetType(Check).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Check).Name, currentElement.Name))
      End If

      Dim target As New Check(provider)
      Return target
    End Function
    Public Shared Function CheckSpeedIndexIsStarted(provider As Provider) As Boolean

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Check.CheckSpeedIndexIsStarted

    End Function

    Public Shared Function CheckWebService(provider As Provider) As Boolean

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Check.CheckWebService

    End Function


    ''' <summary>Refreshes object from backing store.</summary>
    Public Overrides Sub Reload()
      ' Reload reads nothing; it only fails when the instance has no provider.
      If (Me.Provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
    End Sub

    Public Shared Function Create(provider As Provider) As Check

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New Check(provider)

    End Function

  End Class

End Namespace
