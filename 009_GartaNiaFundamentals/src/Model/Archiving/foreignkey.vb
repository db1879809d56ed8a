' Holds one foreign-key constraint of an archived table as four strings and renders it as XML. The
' constructor fills the constraint name, the referenced table, the column of the owning table and
' the referenced column. ToXmlElement reads those same four properties, so values changed through
' the setters after construction appear in its output. Table classes such as Location return lists
' of these from their ForeignKeys property.
Namespace Model.Archiving
    Public Class ForeignKey
        Inherits ArchiveObject

#Region " Constructors "

        ''' <summary>
        ''' Passes Nothing to the base constructor, so a foreign key holds no provider. Argument
        ''' order matters: for Location's NodeType key, column is "NodeType" in Location and
        ''' referenced is "TypeId" in the table "LocationType".
        ''' </summary>
        Public Sub New(name As String, referencedTable As String, column As String, referenced As String)
            MyBase.New(Nothing)

            Me.Name = name
            Me.ReferencedTable = referencedTable
            Me.Column = column
            Me.Referenced = referenced
        End Sub

#End Region

#Region " Name "

        Private _Name As String

        <Archivable()>
        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

#End Region

#Region " ForeignKeyTable "

        Private _ReferencedTable As String

        <Archivable()>
        Public Property ReferencedTable As String
            Get
                Return _ReferencedTable
            End Get
            Set(value As String)
                _ReferencedTable = value
            End Set
        End Property

#End Region

#Region " ReferenceColumn "

        Private _Column As String

        <Archivable()>
        Public Property Column As String
            Get
                Return _Column
            End Get
            Set(value As String)
                _Column = value
            End Set
        End Property

#End Region

#Region " ReferencedColumn "

        Private _Referenced As String

        <Archivable()>
        Public Property Referenced As String
            Get
                Return _Referenced
            End Get
            Set(value As String)
                _Referenced = value
            End Set
        End Property

#End Region

#Region " ToXmlElement "

        ''' <summary>
        ''' Produces name and referencedTable children, followed by a reference element that nests
        ''' column and referenced. The element is created by the given document but not attached to
        ''' it, so the caller must append it. Setting InnerText escapes markup characters in the
        ''' values.
        ''' </summary>
        Public Function ToXmlElement(xmlDocument As Xml.XmlDocument) As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = xmlDocument.CreateElement("foreignKey")
            Dim nameElement As System.Xml.XmlElement = xmlDocument.CreateElement("name")
            nameElement.InnerText = Name
            Dim referencedTableElement As System.Xml.XmlElement = xmlDocument.CreateElement("referencedTable")
            referencedTableElement.InnerText = ReferencedTable
            Dim referenceElement As System.Xml.XmlElement = xmlDocument.CreateElement("reference")
            Dim columnElement As System.Xml.XmlElement = xmlDocument.CreateElement("column")
            columnElement.InnerText = Column
            Dim referencedElement As System.Xml.XmlElement = xmlDocument.CreateElement("referenced")
            referencedElement.InnerText = Referenced
            referenceElement.AppendChild(columnElement)
            referenceElement.AppendChild(referencedElement)
            result.AppendChild(nameElement)
            result.AppendChild(referencedTableElement)
            result.AppendChild(referenceElement)

            Return result
        End Function

#End Region

    End Class
End Namespace
