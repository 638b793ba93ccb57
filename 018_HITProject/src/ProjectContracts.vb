Imports System.Collections
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' Keeps input values across a change of design code or geometry case: getValues stores them
''' before the change, setValues takes them back afterwards (MapController).
''' </summary>
Public Interface IMap
    Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
    Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs)
End Interface

''' <summary>A component of the geometry input, chosen by HitGeometryFactory.</summary>
Public Interface IGeoData
    Inherits IModel, IDataXMLValues, IMap, IComponentDesc
End Interface

''' <summary>A component of the bearing input, chosen by HitBearingFactory.</summary>
Public Interface IBearingData
    Inherits IModel, IDataXMLValues, IMap, IComponentDesc
    ReadOnly Property Piece As BearingPieceType
    ReadOnly Property XBearingParts As BearingPartList
End Interface

''' <summary>A component of the loads input, chosen by HitLoadsFactory.</summary>
Public Interface ILoadData
    Inherits IModel, IDataXMLValues, IMap, IComponentDesc
End Interface

Public Interface ISpecialElements
    Inherits IModel, IDataXMLValues
    Property HTElements As HITHTElements
    Property TransportAnchors As TransportAnchors
End Interface

Public Interface ITransportAnchors
    Inherits IModel, IDataXMLValues
    ReadOnly Property XTransportAnchorParts As TransportAnchorPartList
    ReadOnly Property YTransportAnchorParts As TransportAnchorPartList
End Interface

Public Interface IHTElementPart
    Inherits IModel, IDataXMLValues
    Property Margin(unit As MeasurementUnit(Of Linear)) As Double
    Property No As Integer
End Interface

''' <summary>The unit chosen for each kind of value.</summary>
Public Interface IHitMeasurement
    Property MainLinearUnit As MeasurementUnit(Of Linear)
    Property SlabLinearUnit As MeasurementUnit(Of Linear)
    Property hHITLinearUnit As MeasurementUnit(Of Linear)
    Property LineloadUnit As MeasurementUnit(Of Lineload)
    Property PointloadUnit As MeasurementUnit(Of Pointload)
    Property LineMomentUnit As MeasurementUnit(Of LineMoment)
    Property PointMomentUnit As MeasurementUnit(Of PointMoment)
    Property DistributedloadUnit As MeasurementUnit(Of Distributedload)
    Property EModulUnit As MeasurementUnit(Of Distributedload)
    Property CvzSpringStiffnessUnit As MeasurementUnit(Of SpringStiffness)
    Property CmTorsionalStiffnessUnit As MeasurementUnit(Of TorsionalStiffness)
End Interface

''' <summary>The units and the number format of each input value (service IMeasureUnitService).</summary>
Public Interface IHitMeasurementService
    Inherits IMeasurementService, IHitMeasurement
    Overloads Function Format(unit As MeasurementUnit, id As EVarNameID) As String
    Function ValueToStringWithFormat(value As Double, id As EVarNameID) As String
End Interface

''' <summary>Copies the results of the selection into the position.</summary>
Public Interface IResultController
    Sub Run()
End Interface
