' Holds a concrete grade's name and elastic modulus as a read-only pair shown by its name.
' ValueEquals treats two grades as equal when the names match exactly and the moduli differ by
' less than 0.001.
Imports System.ComponentModel

<Serializable()>
<TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class Concrete

		Public ReadOnly Property Name As String
		Public ReadOnly Property EModul As Double

		Public Sub New(ByVal name As String, ByVal eModul As Double)
			Me.Name = name
			Me.EModul = eModul
		End Sub

		Public Overrides Function ToString() As String
			Return Name
		End Function

		Public Function ValueEquals(ByVal con As Concrete) As Boolean
			If con Is Nothing Then Return False
			Return Me.Name = con.Name And Math.Abs(Me.EModul - con.EModul) < 0.001
		End Function
	End Class
