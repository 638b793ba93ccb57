' Declares the parts a tension bar is built from. Every part reports a stainless-steel flag and
' ds. The derived kinds add geometry for a straight length with rotation, an arc, a conduit, a
' shear stud, or a nested list of parts.
Imports System.ComponentModel

Public Interface ITensionBarPart
#Region "Durchmesser"
    ReadOnly Property IsStainlessSteel As Boolean
    ReadOnly Property ds As Double

#End Region
End Interface

''' <summary>
''' A list part is itself a part, with its own flag, ds and overall Length. The interface does not
''' tie that Length to the lengths of the nested parts.
''' </summary>
Public Interface ITensionBarPartList
    Inherits ITensionBarPart


#Region "Eigenschaften"
    ''' <summary>
    ''' Entries are typed as the base part, so a list part can nest further list parts, and
    ''' consumers must type-check each entry before reading its geometry.
    ''' </summary>
    ReadOnly Property Parts As List(Of ITensionBarPart)
    ReadOnly Property Length As Double

#End Region
End Interface

Public Interface ITensionBarPartLength
    Inherits ITensionBarPart

#Region "Eigenschaften"
    ReadOnly Property Length As Double
    ReadOnly Property Rotation As Double

#End Region
End Interface

Public Interface ITensionBarPartArc
    Inherits ITensionBarPart

#Region "Eigenschaften"
    ReadOnly Property Mx As Double
    ReadOnly Property My As Double
    ReadOnly Property ArcStart As Double
    ReadOnly Property ArcEnd As Double
    ReadOnly Property Radius As Double

#End Region
End Interface

Public Interface ITensionBarPartConduit
    Inherits ITensionBarPart

#Region "Eigenschaften"
    ReadOnly Property Name As String
    ReadOnly Property Diameter As Double
    ReadOnly Property Length As Double
    ReadOnly Property InnerLengthPlan As Double
    ReadOnly Property SkewLengthCut As Double
    ReadOnly Property EndLengthCut As Double
    ReadOnly Property A As Double
    ReadOnly Property B As Double
    ReadOnly Property T As Double
    ReadOnly Property H As Double

#End Region

End Interface

Public Interface ITensionBarPartShearStud
    Inherits ITensionBarPart

#Region "Eigenschaften"
    ReadOnly Property Rotation As Double
    ReadOnly Property ds1 As Double
    ReadOnly Property ds2 As Double
    ReadOnly Property l1 As Double
    ReadOnly Property l2 As Double

#End Region

End Interface
