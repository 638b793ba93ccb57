Imports System.Xml

Namespace Data

    ''' <summary>An object that writes its values as XML elements and reads them back from a node.</summary>
    Public Interface IDataXMLValues
        Function GetXMLValues() As String
        Sub SetXMLValues(xmlNode As XmlNode)
    End Interface

    ''' <summary>Turns a file of another format into the document XML that StructureData reads.</summary>
    Public Interface IFileXMLConverter
        ReadOnly Property OuterXml As String
        Function Load(fileName As String) As Boolean
    End Interface

    ''' <summary>An input form told by StructureData before and after the selected element changes.</summary>
    Public Interface IDataSelectedElementHandling
        Sub DataSelectedElementChanged(sender As Object, e As EventArgs)
        Sub DataSelectedElementChanging(sender As Object, e As EventArgs)
    End Interface

    ''' <summary>How far a position has been calculated; shown as the position's icon.</summary>
    Public Enum PositionStatus
        Empty
        Unfinished
        Finished
    End Enum

End Namespace
