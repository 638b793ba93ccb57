''' <summary>
''' Builds an ISpecificPrinting from the print options, passed ByRef so the factory may replace
''' them, and a service provider.
''' </summary>
public Interface ISpecificPrintingFactory
     Function GetSpecificPrinting(ByRef printingOptions As ResultPrintOption, ByVal serviceContainer As IServiceProvider) As ISpecificPrinting

 End Interface
