Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports System.Linq
Imports HIT.Contract.Sc
Imports FentaVan.Extensions

''' <summary>
''' HitSelectionCommandFactory is a factory to create all available
''' <see cref="IHITSelectionCommand">HIT Selection Commands</see> object
''' based on the case of press element and direction.
''' </summary>
''' <remarks></remarks>
Public Class HitSelectionCommandFactory

    ''' <summary>
    ''' creates a instance of <see cref="IHITSelectionCommand">SelectionCommand</see>,
    ''' that means HitSelectionCommand should implement an <strong>Interface which derived from
    ''' IHitSelectionCommand</strong>,
    ''' use case to create concret case of hit selection command-" _SelectionFactory.GetHitSelectionCommand(element)" .
    ''' </summary>
    ''' <param name="serviceContainer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHitSelectionCommand(ByVal serviceContainer As IServiceProvider) As IHitSelectionCommand
        ' Every call returns a new HitSelectionCommandKernel built on the given service provider.
        ' No case, direction or design code is examined in this method.
        Return New HitSelectionCommandKernel(serviceContainer)
    End Function
End Class
