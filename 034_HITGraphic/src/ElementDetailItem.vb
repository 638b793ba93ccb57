' Builds a detail picture for one summed element: a position marking at the origin and, below it,
' the element's graphic if the graphic data service supplies one. It then shifts everything to the
' requested point.
Imports SellaVia.ViewGraphic
Imports FentaVan.Extensions

Public Class ElementDetailItem
	Inherits vp_PartPicture

	''' <summary>
	''' Der verwaltete Service-Provider
	''' </summary>
	Private ReadOnly m_serviceContainer As IServiceProvider

	''' <summary>
	''' Erzeugt eine neue Instanz des <see cref="ElementDetailItem"/>-Typs.
	''' </summary>
	''' <param name="serviceContainer">Der Service-Provider.</param>
	''' <exception cref="ArgumentNullException">Wenn serviceContainer null ist.</exception>
	Public Sub New(serviceContainer As IServiceProvider)
		m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))
	End Sub


	''' <summary>
	''' Erzeugen des Graphics
	''' </summary>
	Public Sub SetValues(x As Double, y As Double, positionElement As Contract.IHitSumElements)

		Dim startMarking = New PositionMarking
		Me.Add(startMarking)
		startMarking.SetValues(0, 0, positionElement.Position, positionElement.Type)


		' Without the graphic data service only the marking is drawn, and the picture is not moved
		' to x, y.
		Dim graphicData = ServiceContainerExtensions.GetService(Of Data.Graphic.IHitGraphicDataBase)(m_serviceContainer)

		If graphicData IsNot Nothing Then
			Dim graph = graphicData.GetGraphicElement(positionElement)
			If graph IsNot Nothing Then

				Dim detailItem As vp_PartPicture = Nothing
        
				' Sc graphic elements go through the merge factory and all others become a
				' DetailGraphicElement. Both are scaled by 0.001 before the shift, so the Bounds
				' used for it are already scaled.
				If TypeOf graph Is Data.Graphic.Sc.IScGraphicElement Then
				    Dim MergeFactory = New HIT.Graphic.Sc.MergePictureFactory(m_serviceContainer)
                    If MergeFactory IsNot Nothing Then
                        detailItem = MergeFactory.GetPicture(DirectCast(graph, Data.Graphic.Sc.IScGraphicElement), Me.Viewport)
                        Me.Add(detailItem)
                        detailItem.Scaling(0.001, 0.001)
                        ' New Bottom = Bottom - (Bottom + 0.2) = -0.2, so the detail ends 0.2
                        ' below the marking.
                        detailItem.Move(0, -(detailItem.Bounds.Bottom + 0.2))
                    End If
				Else
					detailItem = New DetailGraphicElement(m_serviceContainer, graph, Me.Viewport)
					Me.Add(detailItem)
					detailItem.Scaling(0.001, 0.001)
					' Shifts by half the height plus 0.2; for example, height 1 moves by -0.7.
					detailItem.Move(0, -(detailItem.Bounds.Height / 2 + 0.2))
				End If

			End If

			Me.Move(x, y)

		End If
	End Sub
End Class
