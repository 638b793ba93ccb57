Imports System.Xml
Imports HIT.Contract
Imports SellaVia.Common

''' <summary>
''' Registered in the tests' Services config in place of 019's selection object factory, which is
''' not part of these tests: a loaded position gets empty result lists.
''' </summary>
Public Class EmptySelectionObjectsFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New EmptySelectionObjects()
    End Function

    Private Class EmptySelectionObjects
        Implements IHitSelectionObjectFactory

        Public ReadOnly Property Name As String Implements IService.Name
            Get
                Return NameOf(EmptySelectionObjects)
            End Get
        End Property

        Public Function CreateSumElements(xmlNode As XmlNode) As IHitSumElements Implements IHitSelectionObjectFactory.CreateSumElements
            Return Nothing
        End Function

        Public Function CreatePosElementList(xmlNode As XmlNode) As List(Of IHitSumElements) Implements IHitSelectionObjectFactory.CreatePosElementList
            Return New List(Of IHitSumElements)
        End Function

        Public Function CreateLayingSectionList(xmlNode As XmlNode, ByRef automatic As Boolean) As List(Of ISimpleLayingSection) Implements IHitSelectionObjectFactory.CreateLayingSectionList
            Return New List(Of ISimpleLayingSection)
        End Function
    End Class
End Class
