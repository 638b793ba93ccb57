' Declares interfaces for a bearing part, a transport anchor part and a set of loads. Each raises
' property-change notifications and inherits the data XML values contract. Every length, load or
' moment is read and written through a unit argument.
Imports System.ComponentModel
Imports SellaVia
Imports SellaVia.Common

Public Interface IBearingPart
    Inherits INotifyPropertyChanged, SellaVia.Data.IDataXMLValues

    ''' <summary>
    ''' Because x0 is the Default property, callers can write part(unit) instead of part.x0(unit).
    ''' </summary>
    Default Property x0(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double
    Property l(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double
    Property Support As SupportType
    Property HeightOffsetType As HIT.Contract.HeightOffsetType
    Property Errors As BearingPartErrorItem
    ReadOnly Property ClassType As BearingClassType
    Property HeightOffsetWidth(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double
    Property ConcreteCover(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double

End Interface
Public Interface ITransportAnchorPart
    Inherits INotifyPropertyChanged, SellaVia.Data.IDataXMLValues

    Property Width(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double
    Property Margin(unit As Measurement.MeasurementUnit(Of Measurement.Linear)) As Double
    Property Name As String

End Interface
Public Interface IHTElements
    Inherits INotifyPropertyChanged, SellaVia.Data.IDataXMLValues

    ''' <summary>
    ''' The number returned depends on the unit passed, so the same load read in two different units
    ''' gives two different numbers.
    ''' </summary>
    Property LoadsVerticalToJoints(unit As Measurement.MeasurementUnit(Of Measurement.Pointload)) As Double
    Property LiftingMoments(unit As Measurement.MeasurementUnit(Of Measurement.PointMoment)) As Double
    Property LiftingMomentsY(unit As Measurement.MeasurementUnit(Of Measurement.PointMoment)) As Double

End Interface
