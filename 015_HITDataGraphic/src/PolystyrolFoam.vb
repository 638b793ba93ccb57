''' <summary>
''' Holds fixed foam dimensions. The constructor takes length, width and height in that order, and
''' the three read-only properties return them unchanged through IPolystyrolFoam.
''' </summary>
Public Class PolystyrolFoam
	Implements IPolystyrolFoam

	Private _Height As Double
	Private _Length As Double
	Private _Width As Double

	Public ReadOnly Property Height() As Double Implements IPolystyrolFoam.Height
		Get
			Height = _Height
		End Get
	End Property

	Public ReadOnly Property Length() As Double Implements IPolystyrolFoam.Length
		Get
			Length = _Length
		End Get
	End Property

	Public ReadOnly Property Width() As Double Implements IPolystyrolFoam.Width
		Get
			Width = _Width
		End Get
	End Property

	Public Sub New(length As Double, width As Double, height As Double)
		_Length = length
		_Height = height
		_Width = width
	End Sub
End Class
