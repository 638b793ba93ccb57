Imports FentaVan.Extensions
Imports HIT.Data.Contracts
Imports JetOleDb
Imports HIT.Data.Elements.Poco

Friend Class DBDesignCode_HIT2X_US
	Inherits DBDesignCode_HIT2X_DIN1045_1


	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
		Me.resistanceCalculationHeightOffsetOD = New ResistanceCalculationHeightOffsetOD_US
		Me.m_MIN_ShearBarDs = 10 ' Da Metrisch und Non Metrische Bezeichnung mit Stabdurchmesser zusammenhalngen, kann es hier zu nicht exakten Übereinstimmungen kommen. Fallback-Radius, die diese Aufrundung kompensiert.
	End Sub

	''' <summary>
	''' Diameters are matched exactly. Both 6 and 8 give "#2", and any other value, for example
	''' 6.35, falls through to the base class naming.
	''' </summary>
	Protected Overrides Function ConvertToShearbarDiameterNamePart(shearbarDiameter As Double) As String
		Select Case shearbarDiameter
			Case 6
				Return "#2"
			Case 8
				Return "#2"
			Case 10
				Return "#3"
			Case 12
				Return "#4"
		End Select
		Return MyBase.ConvertToShearbarDiameterNamePart(shearbarDiameter)
	End Function

End Class
