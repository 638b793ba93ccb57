#Region "Option Statements"

Option Strict Off
Option Explicit On

#End Region


''' <summary>
''' Bietet eine Diameter-Length Kombination an.
''' </summary>
Friend Structure BarDSLDiameterCountKey
	''' <summary>
	''' As a structure it uses value equality over all fields, so two keys with the same numbers
	''' are equal.
	''' </summary>
	Public Diameter As Integer
	Public BarCount As Integer
	Public DSLCount As Integer
End Structure

''' <summary>
''' Bietet eine Height-Diameter Kombination an.
''' </summary>
Friend Structure HeightDiameterKey
	Public Height As Integer
	Public Diameter As Integer
	''' <summary>
	''' An unset type defaults to CSB_2_3, whose value is 0.
	''' </summary>
	Public CSB_Type As CSBTYPE
End Structure

''' <summary>
''' Bietet eine Diameter Kombination an.
''' </summary>
Friend Structure CSBTypeDiameterKey
	Public Diameter As Integer
	''' <summary>
	''' An unset type defaults to CSB_2_3, whose value is 0.
	''' </summary>
	Public CSB_Type As CSBTYPE
End Structure

''' <summary>
''' Beschreibt ob mit Wohnö
''' </summary>
Public Enum CSBTYPE
	''' <summary>
	''' TypMC und TypSC
	''' </summary>
	CSB_2_3 = 0
	''' <summary>
	''' TypNC und TypVC
	''' </summary>
	CSB_0_4_6 = 1
End Enum

''' <summary>
''' Bietet eine allgemeine Schnittstelle.
''' </summary>
Friend Interface IHTDataElementProvider
	''' <summary>
	''' Gibt an, ob eine Anforderung bearbeitet werden kann.
	''' </summary>
	''' <param name="name">Der Name der Anforderung.</param>
	''' <returns>Bearbeitbar oder nicht.</returns>
	Function CanProvide(name As String) As Boolean
	''' <summary>
	''' Bearbeitet die Anforderung.
	''' </summary>
	''' <param name="name">Der Name der Anforderung.</param>
	''' <returns>Das Ergebnis.</returns>
	Function Provide(name As String) As IHTDataElement
End Interface
