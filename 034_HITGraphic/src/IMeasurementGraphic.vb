''' <summary>
''' Interface für die grafische Maßdarstellung 
''' </summary>
Public Interface IMeasurementGraphic

#Region "Properties"
    ''' <summary>
    ''' (Читать и писать) Показывать размерность 
    ''' </summary>
    Property UnitVisible() As Boolean

#End Region 'Properties

End Interface
