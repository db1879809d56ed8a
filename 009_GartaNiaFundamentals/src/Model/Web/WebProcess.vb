Imports System.Xml
Namespace Model.Web

	''' <summary>
	''' A short-lived background process record: a text payload in Data plus a Created or Processed
	''' state.
	''' </summary>
	Public Class WebProcess
    Inherits GartaNiaObject

#Region " Constructors & Create Method"

    ''' <summary>
    ''' This constructor is used to instance a WebProcess object
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' This function use to create a instance and a new database record for a WebProcess
    ''' </summary>
    ''' <returns>Instance representing the newly created database record.</returns>
    Public Shared Function Create(ByVal provider As Model.Provider) As WebProcess
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim newWebProcess As New WebProcess(provider)
      Return newWebProcess
    End Function

#End Region

    'CoverageExclude
    Public Overrides Sub Reload()
    End Sub
    'CoverageInclude

#Region " WebProcessId Property "

    Public Property WebProcessId As Integer


#End Region


    ''' <summary>
    ''' Written to XML as integers, so existing numbers must stay fixed when states are added.
    ''' </summary>
    Public Enum ProcessState
      Created = 0
      Processed = 1
    End Enum


    Public Property State As ProcessState


    Public Property Data As String


    Public Property Created As DateTime

    Public Property CreatedBy As Integer

    Public Property LastEdited As DateTime

    Public Property LastEditedBy As Integer

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "webProcessId",         Me.WebProcessId)
      SetAttribute(element, "state",                CInt(Me.State))
      ' The whole payload goes into a single attribute value.
      SetAttribute(element, "data",                 Me.Data)
      SetAttribute(element, "created",              Me.Created)
      SetAttribute(element, "createdBy",            Me.CreatedBy)
      SetAttribute(element, "lastEdited",           Me.LastEdited)
      SetAttribute(element, "lastEditedBy",         Me.LastEditedBy)

      Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As WebProcess

      If currentElement.Name <> GetType(WebProcess).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebProcess).Name}. Was {currentElement.Name}.")
      End If

      Dim newWebProcess As New WebProcess(provider)

      With newWebProcess
        .WebProcessId           = GetInteger(currentElement, "webProcessId")
        ' CType does not check the number, so a value with no matching member becomes an undefined
        ' ProcessState.
        .State                  = CType(GetInteger(currentElement, "state"), ProcessState)
        .Data                   = GetString(currentElement, "data")
        .Created                = GetDate(currentElement, "created")
        .CreatedBy              = GetInteger(currentElement, "createdBy")
        .LastEdited             = GetDate(currentElement, "lastEdited")
        .LastEditedBy           = GetInteger(currentElement, "lastEditedBy")
      End With


      Return newWebProcess

    End Function

#Region "Load methods "

    ''' <summary>
    ''' This function loads a specific WebProcess by id.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Model.Provider, ByVal webProcessId As Integer) As WebProcess
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.WebProcess.LoadById(webProcessId)
    End Function


#End Region

#Region "Delete methods "

    ''' <summary>
    ''' This function deletes a WebProcess given by WebProcessId.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Model.Provider, ByVal webProcessId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.WebProcess.Delete(webProcessId)
    End Sub

    ''' <summary>
    ''' This method will delete this WebProcess and then set the ID to null
    ''' </summary>
    Public Sub [Delete]()
      ' The provider call must come before clearing the id, because it needs the current id.
      Provider.WebProcess.Delete(Me.WebProcessId)
      ' Assigning Nothing to an Integer stores 0, so the id reads 0 after deletion.
      Me.WebProcessId = Nothing
    End Sub

    ''' <summary>
    ''' This function deletes all obsolete processes
    ''' </summary>
    Public Shared Sub DeleteObsoleteProcesses(ByVal provider As Model.Provider)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Which processes count as obsolete is decided by the provider; this method only checks the
      ' argument.
      provider.WebProcess.DeleteObsoleteWebProcesses()
    End Sub

#End Region

#Region "Save methods "

    ''' <returns>Returns and Sets the ID of the WebProcess</returns>
    Public Shared Function Save(ByVal provider As Model.Provider, ByVal webProcess As WebProcess) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.WebProcess.Save(webProcess)
    End Function

    ''' <summary>
    ''' Will save all properties to db
    ''' </summary>
    Public Sub Save()
      ' The provider's return value replaces the id, so after Save this object carries the id used
      ' by Delete.
      WebProcessId = Provider.WebProcess.Save(CType(Me, WebProcess))
    End Sub

#End Region

  End Class

End Namespace
