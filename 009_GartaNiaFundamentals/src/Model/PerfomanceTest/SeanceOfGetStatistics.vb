' Describes one statistics-gathering run: the time it happened and the service type that triggered
' it. XmlSerializer skips the enum property and goes through SourceServiceTypeInt, an integer view
' of the same field. That integer view's setter maps any undefined number to
' ConfigurationEnum.NONE.
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals.Model.Configuration

Namespace Model.PerfomanceTest

    <Serializable()>
    <XmlRoot("SeanceOfGetStatistics")>
    Public Class SeanceOfGetStatistics

        Private _DateGetStatistics As DateTime = DateTime.MinValue
        Public Property DateGetStatistics() As DateTime
            Get
                Return _DateGetStatistics
            End Get
            Set(ByVal value As DateTime)
                _DateGetStatistics = value
            End Set
        End Property

        Private _SourceServiceType As ConfigurationEnum = ConfigurationEnum.NONE
        <XmlIgnore>
        Public Property SourceServiceType() As ConfigurationEnum
            Get
                Return _SourceServiceType
            End Get
            Set(value As ConfigurationEnum)
                _SourceServiceType = value
            End Set
        End Property
        ''' <summary>
        ''' This property is an interface to deal with SourceServiceType in database
        ''' </summary>
        Public Property SourceServiceTypeInt() As Integer
            Get
                Return CType(_SourceServiceType, Integer)
            End Get
            Set(value As Integer)
                ' Only values defined in ConfigurationEnum are kept; any other integer becomes
                ' NONE, so the field never holds an out-of-range enum value.
                If [Enum].IsDefined(GetType(ConfigurationEnum), value) Then
                    _SourceServiceType = CType(value, ConfigurationEnum)
                Else
                    _SourceServiceType = ConfigurationEnum.NONE
                End If
            End Set
        End Property

    End Class
End Namespace
