' Holds the results of a position: a list of position elements, a list of laying sections, a
' validation flag and an Automatic flag. Status derives the position's state from the section list
' and the validation flag on every read. GetXMLValues writes position elements by reflection over
' their public properties and lets each laying section write itself through IDataXMLValues.
' SetXMLValues rebuilds both lists through the IHitSelectionObjectFactory service instead of
' parsing them here.
Imports System.Text
Imports System.ComponentModel
Imports HIT.Contract
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports HIT.Contract.IHitFacade
Imports System.Reflection
Imports HIT.Services
Imports HIT.Contract.HitGroup

<Serializable(), _
System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class Results
    Implements IDataXMLValues

    Public Sub New()

    End Sub

    ''' <summary>
    ''' SetXMLValues replaces both lists with new instances, so a caller holding a list taken
    ''' earlier from PosElementList or LayingSectionList keeps the old list after a load.
    ''' </summary>
    Private _PosElementList As New List(Of IHitSumElements)
    Public ReadOnly Property PosElementList() As List(Of IHitSumElements)
        Get
            Return _PosElementList
        End Get
    End Property

    Private _LayingSectionList As New List(Of ISimpleLayingSection)
    Public ReadOnly Property LayingSectionList() As List(Of ISimpleLayingSection)
        Get
            Return _LayingSectionList
        End Get
    End Property

    Private Const _Delta As Double = 0.0001
    ''' <summary>
    ''' Starts true. It is written as "true" or "false" inside the LayingSectionList element and
    ''' handed to the factory when sections are read.
    ''' </summary>
    Private _Automatic As Boolean = True

    Public Property Automatic() As Boolean
        Get
            Return _Automatic
        End Get
        Set(value As Boolean)
            _Automatic = value
        End Set
    End Property

    Public ReadOnly Property Delta() As Double
        Get
            Return _Delta
        End Get
    End Property

    Private m_isValidationError As Boolean = False
    Public Property IsValidationError() As Boolean
        Get
            Return m_isValidationError
        End Get
        Set(value As Boolean)
            m_isValidationError = value
        End Set
    End Property

    ''' <summary>
    ''' Checks in order: no laying sections gives Empty; any section whose ElementList is Nothing or
    ''' empty gives Unfinished; otherwise a validation error gives Unfinished; only then Finished.
    ''' The position element list plays no part.
    ''' </summary>
    Public ReadOnly Property [Status] As PositionStatus
        Get
            If (_LayingSectionList.Count = 0) Then
                Return PositionStatus.Empty
            End If
            For i As Integer = 0 To _LayingSectionList.Count - 1
                If (_LayingSectionList(i).ElementList Is Nothing OrElse _LayingSectionList(i).ElementList.Count = 0) Then
                    Return PositionStatus.Unfinished
                End If
            Next

            If IsValidationError Then
                Return PositionStatus.Unfinished
            End If

            Return PositionStatus.Finished
        End Get
    End Property


    ''' <summary>
    ''' Empties both lists but leaves Automatic and IsValidationError unchanged; Status then reports
    ''' Empty.
    ''' </summary>
    Public Sub Clear()
        _PosElementList.Clear()
        _LayingSectionList.Clear()
    End Sub

#Region "Xml Document"

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim stringBuilder As New StringBuilder
        stringBuilder.Append("<Results>")

        stringBuilder.Append(XML.ValueString("IsValidationError", IsValidationError.ToString))
        'Write the position element list(Foundation...) to XML.
        stringBuilder.Append("<PositionsList>")
        If _PosElementList.Count > 0 Then

            For i As Integer = 0 To _PosElementList.Count - 1
                ' Each public property of a position element is written: interface-typed values
                ' become a nested element named after the property, measurements write their SI
                ' value, and all other values write ToString.
                Dim propertyInfoArray As PropertyInfo() = _PosElementList(i).GetType.GetProperties()
                stringBuilder.Append("<Position>")
                For j As Integer = 0 To propertyInfoArray.Length - 1
                    If propertyInfoArray(j).PropertyType.IsInterface Then
                        Dim _obj As Object = propertyInfoArray(j).GetValue(_PosElementList(i), Nothing)
                        ' An interface property holding Nothing is left out entirely, while a
                        ' Nothing inside the nested object is written as an empty value.
                        If _obj IsNot Nothing Then
                            Dim objPPArray As PropertyInfo() = _obj.GetType.GetProperties()
                            stringBuilder.Append(String.Format("<{0}>", propertyInfoArray(j).Name))
                            For n As Integer = 0 To objPPArray.Length - 1
                                ' Token properties of nested objects are never written.
                                If objPPArray(n).Name = "Token" Then Continue For
                                Dim pValue As Object = objPPArray(n).GetValue(_obj, Nothing)
                                If pValue Is Nothing Then
                                    stringBuilder.Append(XML.ValueString(objPPArray(n).Name, String.Empty))
                                Else
                                    stringBuilder.Append(XML.ValueString(objPPArray(n).Name, pValue.ToString))
                                End If
                            Next
                            stringBuilder.Append(String.Format("</{0}>", propertyInfoArray(j).Name))
                        End If
                    ElseIf propertyInfoArray(j).PropertyType.IsSubclassOf(GetType(MeasurementBase)) Then
                        Dim m As MeasurementBase = propertyInfoArray(j).GetValue(_PosElementList(i), Nothing)
                        stringBuilder.Append(XML.ValueString(propertyInfoArray(j).Name, m.ValueSI.ToString()))
                    Else
                        stringBuilder.Append(XML.ValueString(propertyInfoArray(j).Name, propertyInfoArray(j).GetValue(_PosElementList(i), Nothing).ToString))
                    End If

                Next
                stringBuilder.Append("</Position>")
            Next
        End If

        stringBuilder.Append("</PositionsList>")

        'Write the section layed list(Pipe, Sill, Cap) in foundation position to XML.
        stringBuilder.Append("<LayingSectionList>")

        ' IIf returns Object, hence the ToString call. The flag comes before the sections inside
        ' LayingSectionList.
        stringBuilder.Append(XML.ValueString("Automatic", IIf(_Automatic = True, "true", "false").ToString))

        If _LayingSectionList IsNot Nothing Then
            For i As Integer = 0 To _LayingSectionList.Count - 1
                ' Each section must implement IDataXMLValues, otherwise this cast throws
                ' InvalidCastException.
                stringBuilder.Append(CType(_LayingSectionList(i), IDataXMLValues).GetXMLValues())
            Next
        End If
        stringBuilder.Append("</LayingSectionList>")

        stringBuilder.Append("</Results>")
        Return stringBuilder.ToString()
    End Function

    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        ' The factory is fetched from the application service registry, so that service must be
        ' registered before any load.
        Dim xmlService As IHitSelectionObjectFactory = CType(CType(ApplicationServices.GetInstance, IApplicationServices).GetService(GetType(IHitSelectionObjectFactory)), IHitSelectionObjectFactory)
        _PosElementList = xmlService.CreatePosElementList(xmlNode)
        _LayingSectionList = xmlService.CreateLayingSectionList(xmlNode, _Automatic)
        ' The current flag is passed as the fallback value, so IsValidationError keeps its value
        ' when the node is absent.
        IsValidationError = XML.GetAttributes(xmlNode.SelectSingleNode("IsValidationError"), "value", IsValidationError)

        ' Only the position list gets an empty-list fallback, so PosElementList is not Nothing
        ' after a load.
        If _PosElementList Is Nothing Then _PosElementList = New List(Of IHitSumElements)
    End Sub

#End Region '//Xml Document

End Class
