' Defines the parts a tension bar is made of: straight lengths, arcs, shear studs, conduits and
' nested part lists. The base class holds the stainless-steel flag and the ds value that every
' part exposes through ITensionBarPart. Subclasses fill these through their constructors and keep
' their own geometry read-only. Conduit and list parts declare their own ds with Overloads, which
' hides the base property only when the concrete type is used. Through ITensionBarPart, the base
' m_ds still answers, and their constructors leave it at 0.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Infer Off

#End Region

Imports System.Collections.Generic

#Region "TensionBarPartBase"

Public Class TensionBarPartBase
	Implements ITensionBarPart

	''' <summary>
	''' False unless a subclass constructor or Is_StainlessSteel sets it.
	''' </summary>
	Protected m_isStainlessSteel As Boolean = False

	Public ReadOnly Property IsStainlessSteel As Boolean Implements ITensionBarPart.IsStainlessSteel
		Get
			Return m_isStainlessSteel
		End Get
	End Property

	''' <summary>
	''' The only way to change the flag after construction; the interface side stays read-only.
	''' </summary>
	Public WriteOnly Property Is_StainlessSteel As Boolean
		Set(value As Boolean)
			m_isStainlessSteel = value
		End Set
	End Property

	''' <summary>
	''' Stays 0 for parts whose constructor does not set it, namely shear studs, conduits and part
	''' lists.
	''' </summary>
	Protected m_ds As Double = 0.0
	Public ReadOnly Property ds As Double Implements ITensionBarPart.ds
		Get
			Return m_ds
		End Get
	End Property
End Class

#End Region


#Region "TensionBarPartArc"

Public Class TensionBarPartArc
	Inherits TensionBarPartBase
	Implements ITensionBarPartArc

	Private m_arcStart As Double = 0.0
	Private m_arcEnd As Double = 0.0
	Private m_mx As Double = 0.0
	Private m_my As Double = 0.0
	Private m_radius As Double = 0.0

	''' <summary>
	''' The flag and ds come after the arc values here, unlike TensionBarPartLength, where length
	''' and rotation come first.
	''' </summary>
	Public Sub New(arcStart As Double, arcEnd As Double, mx As Double, [my] As Double, radius As Double, isStainlessSteel As Boolean, ds As Double)
		m_isStainlessSteel = isStainlessSteel
		m_ds = ds
		m_arcStart = arcStart
		m_arcEnd = arcEnd
		m_mx = mx
		m_my = [my]
		m_radius = radius
	End Sub

	Public ReadOnly Property ArcEnd As Double Implements ITensionBarPartArc.ArcEnd
		Get
			Return m_arcEnd
		End Get
	End Property

	Public ReadOnly Property ArcStart As Double Implements ITensionBarPartArc.ArcStart
		Get
			Return m_arcStart
		End Get
	End Property

	Public ReadOnly Property Mx As Double Implements ITensionBarPartArc.Mx
		Get
			Return m_mx
		End Get
	End Property

	Public ReadOnly Property [My] As Double Implements ITensionBarPartArc.[My]
		Get
			Return m_my
		End Get
	End Property

	Public ReadOnly Property Radius As Double Implements ITensionBarPartArc.Radius
		Get
			Return m_radius
		End Get
	End Property
End Class

#End Region


#Region "TensionBarPartLength"

Public Class TensionBarPartLength
	Inherits TensionBarPartBase
	Implements ITensionBarPartLength

	Private m_length As Double = 0.0
	Private m_rotation As Double = 0.0

	''' <summary>
	''' The factory fills these from the Length, LengthRotation, IsStainlessSteel and Diameter
	''' columns, in this order.
	''' </summary>
	Public Sub New(length As Double, rotation As Double, isStainlessSteel As Boolean, ds As Double)
		m_length = length
		m_rotation = rotation
		m_isStainlessSteel = isStainlessSteel
		m_ds = ds
	End Sub

	Public ReadOnly Property Length As Double Implements ITensionBarPartLength.Length
		Get
			Return m_length
		End Get
	End Property

	Public ReadOnly Property Rotation As Double Implements ITensionBarPartLength.Rotation
		Get
			Return m_rotation
		End Get
	End Property
End Class

#End Region


#Region "TensionBarPartShearStud"

Public Class TensionBarPartShearStud
	Inherits TensionBarPartBase
	Implements ITensionBarPartShearStud

	Private m_ds1 As Double = 0.0
	Private m_ds2 As Double = 0.0
	Private m_l1 As Double = 0.0
	Private m_l2 As Double = 0.0
	Private m_rotation As Double = 0.0

	''' <summary>
	''' The two diameters are kept separately as ds1 and ds2; the base ds is not set and stays 0.
	''' </summary>
	Public Sub New(l1 As Double, l2 As Double, ds1 As Double, ds2 As Double, rotation As Double, isStainlessSteel As Boolean)
		m_rotation = rotation
		m_isStainlessSteel = isStainlessSteel
		m_ds1 = ds1
		m_ds2 = ds2
		m_l1 = l1
		m_l2 = l2
	End Sub

	Public ReadOnly Property ds1 As Double Implements ITensionBarPartShearStud.ds1
		Get
			Return m_ds1
		End Get
	End Property

	Public ReadOnly Property ds2 As Double Implements ITensionBarPartShearStud.ds2
		Get
			Return m_ds2
		End Get
	End Property

	Public ReadOnly Property l1 As Double Implements ITensionBarPartShearStud.l1
		Get
			Return m_l1
		End Get
	End Property

	Public ReadOnly Property l2 As Double Implements ITensionBarPartShearStud.l2
		Get
			Return m_l2
		End Get
	End Property

	Public ReadOnly Property Rotation As Double Implements ITensionBarPartShearStud.Rotation
		Get
			Return m_rotation
		End Get
	End Property
End Class

#End Region


#Region "TensionBarPartConduit"

Public Class TensionBarPartConduit
	Inherits TensionBarPartBase
	Implements ITensionBarPartConduit

	Private m_name As String = String.Empty
	Private m_a As Double = 0.0
	Private m_b As Double = 0.0
	Private m_t As Double = 0.0
	Private m_h As Double = 0.0
	Private m_diameter As Double = 0.0
	Private m_length As Double = 0.0
	Private m_innerLengthPlan As Double = 0.0
	Private m_endLengthCut As Double = 0.0
	Private m_skewLengthCut As Double = 0.0


	''' <summary>
	''' The argument order matches the factory's column order from ConduitName through
	''' ConduitSkewLengthCut. The base m_ds is not set.
	''' </summary>
	Public Sub New(name As String,
				   isStainlessSteel As Boolean,
				   a As Double, b As Double, t As Double, h As Double,
				   diameter As Double, length As Double, innerLengthPlan As Double,
				   endLengthCut As Double, skewLengthCut As Double)
		m_name = name
		m_isStainlessSteel = isStainlessSteel
		m_a = a
		m_b = b
		m_t = t
		m_h = h
		m_diameter = diameter
		m_length = length
		m_innerLengthPlan = innerLengthPlan
		m_endLengthCut = endLengthCut
		m_skewLengthCut = skewLengthCut
	End Sub

	Public ReadOnly Property A As Double Implements ITensionBarPartConduit.A
		Get
			Return m_a
		End Get
	End Property

	Public ReadOnly Property B As Double Implements ITensionBarPartConduit.B
		Get
			Return m_b
		End Get
	End Property

	Public ReadOnly Property Diameter As Double Implements ITensionBarPartConduit.Diameter
		Get
			Return m_diameter
		End Get
	End Property

	Public ReadOnly Property EndLengthCut As Double Implements ITensionBarPartConduit.EndLengthCut
		Get
			Return m_endLengthCut
		End Get
	End Property

	Public ReadOnly Property H As Double Implements ITensionBarPartConduit.H
		Get
			Return m_h
		End Get
	End Property

	Public ReadOnly Property InnerLengthPlan As Double Implements ITensionBarPartConduit.InnerLengthPlan
		Get
			Return m_innerLengthPlan
		End Get
	End Property

	Public ReadOnly Property Length As Double Implements ITensionBarPartConduit.Length
		Get
			Return m_length
		End Get
	End Property

	Public ReadOnly Property Name As String Implements ITensionBarPartConduit.Name
		Get
			Return m_name
		End Get
	End Property

	Public ReadOnly Property SkewLengthCut As Double Implements ITensionBarPartConduit.SkewLengthCut
		Get
			Return m_skewLengthCut
		End Get
	End Property

	Public ReadOnly Property T As Double Implements ITensionBarPartConduit.T
		Get
			Return m_t
		End Get
	End Property

	''' <summary>
	''' Gives Diameter only when read on a TensionBarPartConduit variable. Through ITensionBarPart,
	''' the base value 0 is returned instead.
	''' </summary>
	Public Overloads ReadOnly Property ds As Double
		Get
			Return Diameter
		End Get
	End Property
End Class

#End Region


#Region "TensionBarPartList"

Public Class TensionBarPartList
	Inherits TensionBarPartBase
	Implements ITensionBarPartList

	''' <summary>
	''' The list is stored by reference, so later changes by the caller show through Parts. The
	''' length is taken as given, not summed from the parts.
	''' </summary>
	Public Sub New(parts As List(Of ITensionBarPart), length As Double, isStainlessSteel As Boolean)
		_parts = parts
		_length = length
		m_isStainlessSteel = isStainlessSteel
	End Sub

	Private ReadOnly _parts As List(Of ITensionBarPart)

	Public ReadOnly Property Parts As List(Of ITensionBarPart) Implements ITensionBarPartList.Parts
		Get
			Return _parts
		End Get
	End Property

	Private ReadOnly _length As Double = 0.0

	Public ReadOnly Property Length As Double Implements ITensionBarPartList.Length
		Get
			Return _length
		End Get
	End Property

	''' <summary>
	''' Reports the first part's ds; for example, parts with ds 10 and 14 give 10, while a null or
	''' empty list gives 0. As with conduits, this hides the base ds only on the concrete type.
	''' </summary>
	Public Overloads ReadOnly Property ds As Double
		Get
			If _parts IsNot Nothing AndAlso _parts.Count > 0 Then
				Return _parts(0).ds
			Else
				Return 0.0
			End If
		End Get
	End Property
End Class

#End Region
