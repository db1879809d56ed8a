Imports System.Xml

Namespace Model.Alert
  ''' <summary>
  ''' Password expiry alert. Only the message and body go into CustomData; the image is fixed.
  ''' </summary>
  Public Class UserExpirePasswordAlert
    Inherits Alert

#Region " Constants "

    'Request-Code for image: £KP100164FFFFFF£
    Public Const MAIN_IMAGE_ENUM As Enums.Images = CType(164, Enums.Images)

    'Request-Code for image: £KP10083FFFFFF£
    Public Const WARNING_IMAGE_ENUM As Enums.Images = CType(83, Enums.Images)

#End Region

    ' User custom data template:
    ' <object>
    '   <element alertMessageBody="" alertMessage=""/>
    ' </object>

#Region " Private vars "

    Private _AlertMessageBody As String
    Private _AlertMessage As String

#End Region

    Friend Sub New(ByVal provider As Provider)
      SetProvider(provider)
      Me.EventType = Enums.AlertEventType.UserExpirePassword
    End Sub

    Public Shared Shadows Function Create(ByVal provider As Provider) As UserExpirePasswordAlert
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New UserExpirePasswordAlert(provider)
    End Function

    ''' <summary>
    ''' Always MAIN_IMAGE_ENUM. The image is not stored in CustomData.
    ''' </summary>
    Overrides ReadOnly Property Image As Enums.Images
      Get
        Return MAIN_IMAGE_ENUM
      End Get
    End Property

    Overrides ReadOnly Property AlertMessage As String
      Get
        Return _AlertMessage
      End Get
    End Property

    Overrides ReadOnly Property AlertMessageBody As String
      Get
        Return _AlertMessageBody
      End Get
    End Property


#Region " Metoder for XML serialization "

    ''' <summary>
    ''' Same layout as the SystemAlert payload but without image attributes. Null or empty strings
    ''' are left out.
    ''' </summary>
    Friend Overrides Sub PackXml()
      Dim currentXmlDocument As New XmlDocument
      Dim currentXmlElement As XmlElement
      Dim currentXmlOuterElement As XmlElement

      ' Add root element in xml document that we use to store data
      currentXmlOuterElement = currentXmlDocument.CreateElement("object")
      currentXmlElement = currentXmlOuterElement.OwnerDocument.CreateElement(Me.GetType().Name)
      currentXmlOuterElement.AppendChild(currentXmlElement)
      currentXmlDocument.AppendChild(currentXmlOuterElement)

      ' Add attributes
      If Not String.IsNullOrEmpty(_AlertMessageBody) Then SetAttribute(currentXmlElement, "alertMessageBody", _AlertMessageBody)
      If Not String.IsNullOrEmpty(_AlertMessage) Then SetAttribute(currentXmlElement, "alertMessage", _AlertMessage)

      Me.CustomData = currentXmlDocument.OuterXml
    End Sub

    ''' <summary>
    ''' A missing attribute or an unrecognised layout leaves the current field values as they are.
    ''' </summary>
    Friend Overrides Sub UnpackXml()
      Dim currentXmlDocument As New XmlDocument
      Dim currentXmlElement As XmlElement
      Dim currentXmlBaseName As XmlElement

      currentXmlDocument.LoadXml(Me.CustomData)
      currentXmlBaseName = TryCast(currentXmlDocument.SelectSingleNode("object"), XmlElement)

      If Not currentXmlBaseName Is Nothing AndAlso currentXmlBaseName.HasChildNodes AndAlso currentXmlBaseName.ChildNodes.Count > 0 Then
        currentXmlElement = TryCast(currentXmlBaseName.ChildNodes(0), XmlElement)
      Else
        currentXmlElement = TryCast(currentXmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

      If Not currentXmlElement Is Nothing Then
        If currentXmlElement.HasAttribute("alertMessageBody") Then _AlertMessageBody = GetString(currentXmlElement, "alertMessageBody")
        If currentXmlElement.HasAttribute("alertMessage") Then _AlertMessage = GetString(currentXmlElement, "alertMessage")
      End If
    End Sub

    Public Overrides Function IsFollowAllowed() As Boolean
      Return False
    End Function

#End Region


    Shadows Sub SetAlert(ByVal alertMessageBody As String, ByVal alertMessage As String)
      _AlertMessageBody = alertMessageBody
      _AlertMessage = alertMessage
    End Sub

    ''' <param name="delayToExpire">Accepted values range 1-999. If value is outside of range it will return an "empty" value.</param>
    ''' <returns>A 0 if failed of a value > 0 if success.</returns>
    Public Shared Function JoinDateAndDelayToExpire(dateAsIntOfExpire As Integer, delayToExpire As Integer) As Integer
      ' Packs the two values as date * 1000 + delay, e.g. 45000 and 30 give 45000030. An exception
      ' anywhere inside returns 0.
      Try
        Dim complexDataAsIntOfExpireAndDelayToExpire As Integer = 0

        ' 0 is the failure value, returned for a date that fails the check or for a delay outside
        ' 1-999.
        If Not GartaNia.Fundamentals.General.IsDateAsIntRealDate(dateAsIntOfExpire) Then
          Return complexDataAsIntOfExpireAndDelayToExpire
        End If

        ' The delay must fit the low three decimal digits. 1000 would carry into the date part,
        ' and 0 could not be told apart on split.
        If (delayToExpire <= 0 Or delayToExpire > 999) Then
          Return complexDataAsIntOfExpireAndDelayToExpire
        End If

        ' Use factor 1000 ^ 1
        complexDataAsIntOfExpireAndDelayToExpire = dateAsIntOfExpire * 1000 + delayToExpire

        Return complexDataAsIntOfExpireAndDelayToExpire
      Catch ex As Exception
        Return 0
      End Try
    End Function

    ''' <summary>
    ''' NOTE: This routine should only be used if one will have ONE single value. That is used for all parameters.
    ''' </summary>
    Public Shared Function SplitDateAndDelayToExpire(complexDataAsIntOfExpireAndDelayToExpire As Integer, ByRef dateAsIntOfExpire As Integer, ByRef delayToExpire As Integer) As Boolean
      ' This reverses JoinDateAndDelayToExpire. Both outputs are reset to 0 first; after a False
      ' return past the division, dateAsIntOfExpire may still hold the quotient.
      Try
        Dim success As Boolean = False

        dateAsIntOfExpire = 0
        delayToExpire = 0

        ' The bounds are OLE Automation day numbers from ToOADate, converted from Double to
        ' Integer.
        Dim minValueDateAsInt As Integer = GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR.ToOADate
        Dim maxValueDateAsInt As Integer = GartaNia.Fundamentals.General.MAX_REAL_DATE.ToOADate

        ' Example: 19441017876 is a too large number to hold any original value from the Complex number.
        ' Original value can be anything between:
        ' MIN 19000000000
        ' MAX 21179679999

        ' Also if number is the value 0, then it should be < 0. Value 0 is used in DB.
        ' NOTE: This value is not complete or correct.
        ' NOTE: It has only the right range if str argument ha e length < 19.
        If (complexDataAsIntOfExpireAndDelayToExpire < minValueDateAsInt * 1000 OrElse complexDataAsIntOfExpireAndDelayToExpire > maxValueDateAsInt * 1000) Then
          ' Reached when the packed value lies below min * 1000 or above max * 1000.
          Return success
        End If

        ' 19441018876 \ 1000 = 19441018
        dateAsIntOfExpire = complexDataAsIntOfExpireAndDelayToExpire \ 1000

        '18930000 is outside of range
        If (dateAsIntOfExpire > minValueDateAsInt) AndAlso (dateAsIntOfExpire < maxValueDateAsInt) Then
          '19441018876 - 19441018000 = 876
          delayToExpire = complexDataAsIntOfExpireAndDelayToExpire - (dateAsIntOfExpire * 1000)

          ' Reached only when the date part lies strictly between the two bounds. A remainder of 0
          ' means no delay was packed, so it fails.
          If (delayToExpire > 0 And delayToExpire <= 999) Then
            success = True
          End If
        End If

        Return success
      Catch ex As Exception
        Return False
      End Try
    End Function

  End Class
End Namespace
