Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("HIT.Windows.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cornerfill() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cornerfill", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DesignedLocation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignedLocation", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Drucken ähnelt.
        '''</summary>
        Friend ReadOnly Property Direction() As String
            Get
                Return ResourceManager.GetString("Direction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die &lt;DXFElementGraphic&gt;
        '''&lt;Id&gt;1&lt;/Id&gt;
        '''&lt;Name&gt;Achsen/Dalnono-ein-Element&lt;/Name&gt;
        '''&lt;Element&gt;
        '''&lt;Marke&gt;HIM_STB_02&lt;/Marke&gt;
        '''&lt;PP&gt;
        '''&lt;X&gt;8&lt;/X&gt;
        '''&lt;Y&gt;2&lt;/Y&gt;
        '''&lt;Z&gt;0&lt;/Z&gt;
        '''&lt;/PP&gt;
        '''&lt;HP&gt;
        '''&lt;X&gt;14.5&lt;/X&gt;
        '''&lt;Y&gt;2&lt;/Y&gt;
        '''&lt;Z&gt;0&lt;/Z&gt;
        '''&lt;/HP&gt;
        '''&lt;SP&gt;
        '''&lt;X&gt;14.5&lt;/X&gt;
        '''&lt;Y&gt;2&lt;/Y&gt;
        '''&lt;Z&gt;0&lt;/Z&gt;
        '''&lt;/SP&gt;
        '''&lt;HP&gt;
        '''&lt;X&gt;21&lt;/X&gt;
        '''&lt;Y&gt;2&lt;/Y&gt;
        '''&lt;Z&gt;0&lt;/Z&gt;
        '''&lt;/HP&gt;
        '''&lt;SP&gt;
        '''&lt;X&gt;21&lt;/X&gt;
        '''&lt;Y&gt;2&lt;/Y&gt;
        '''&lt;Z&gt;0&lt;/Z&gt;
        '''&lt; [Rest der Zeichenfolge wurde abgeschnitten]&quot;; ähnelt.
        '''</summary>
        Friend ReadOnly Property DXFElementGraphic() As String
            Get
                Return ResourceManager.GetString("DXFElementGraphic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die EMail ähnelt.
        '''</summary>
        Friend ReadOnly Property EMail() As String
            Get
                Return ResourceManager.GetString("EMail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Dalnono_group_small() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dalnono_group_small", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DALNONO_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DALNONO_logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die HilfeKT.chm ähnelt.
        '''</summary>
        Friend ReadOnly Property HelpFile() As String
            Get
                Return ResourceManager.GetString("HelpFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HIT_CE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HIT_CE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HIT_Europa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HIT_Europa", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HIT_Logo_CE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HIT_Logo_CE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HIT_Logo_Europa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HIT_Logo_Europa", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property HIT_Spashscreen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HIT Spashscreen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die It supports a number next to each other, should they parallel to the joints verticalen joint beading or slab be cut? ähnelt.
        '''</summary>
        Friend ReadOnly Property ItSupportsANumberNextToEachOtherShouldThey() As String
            Get
                Return ResourceManager.GetString("ItSupportsANumberNextToEachOtherShouldThey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Meldator_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Meldator_logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lifting_Moments() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lifting_Moments", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Parallel_to_joints() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Parallel_to_joints", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Perpendicular_to_joints() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Perpendicular_to_joints", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RAL_Guetezeichen_6582_farbig() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RAL_Guetezeichen_6582_farbig", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The Sourcecode in the base form is not constructed correctly! ähnelt.
        '''</summary>
        Friend ReadOnly Property SourceFormIsNotConstructedCorrectly() As String
            Get
                Return ResourceManager.GetString("SourceFormIsNotConstructedCorrectly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The authorisation code is not valid, to use the full quality of the program you need a new authorisation code ähnelt.
        '''</summary>
        Friend ReadOnly Property TheAuthorisationCodeIsNotValid() As String
            Get
                Return ResourceManager.GetString("TheAuthorisationCodeIsNotValid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The authorisation code is valid, to use the full quality of the software you need a authorisation code ähnelt.
        '''</summary>
        Friend ReadOnly Property TheAuthorisationCodeIsValid() As String
            Get
                Return ResourceManager.GetString("TheAuthorisationCodeIsValid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The concrete{0} was not found in the list of concrete strength classes! ähnelt.
        '''</summary>
        Friend ReadOnly Property TheConcrete0WasNotFoundInTheListOfConcreteStrengthClasses() As String
            Get
                Return ResourceManager.GetString("TheConcrete0WasNotFoundInTheListOfConcreteStrengthClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The requested site could not be opened ähnelt.
        '''</summary>
        Friend ReadOnly Property TheRequestedSiteCouldNotBeOpened() As String
            Get
                Return ResourceManager.GetString("TheRequestedSiteCouldNotBeOpened", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Warning ähnelt.
        '''</summary>
        Friend ReadOnly Property Warning() As String
            Get
                Return ResourceManager.GetString("Warning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Web ähnelt.
        '''</summary>
        Friend ReadOnly Property Web() As String
            Get
                Return ResourceManager.GetString("Web", resourceCulture)
            End Get
        End Property
    End Module
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class InputResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("HIT.Windows.InputResources", GetType(InputResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die B0 ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property B0() As String
            Get
                Return ResourceManager.GetString("B0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die BQ ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property BQ() As String
            Get
                Return ResourceManager.GetString("BQ", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Building physics (enhanced calculation) ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property BuildingPhysics() As String
            Get
                Return ResourceManager.GetString("BuildingPhysics", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Below a special case must be selected. The program will select Case 1.1 as default. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case1_1ToolTip() As String
            Get
                Return ResourceManager.GetString("Case1_1ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Below a special case must be selected. The program will select Case 1.2 as default. ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case1_2ToolTip() As String
            Get
                Return ResourceManager.GetString("Case1_2ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Schließ die Lücke mit Ortbeton oder Fertigteilen (V=nicht umsetzbar) wie Fertigteile für Dachtafelemente ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case2ToolTip() As String
            Get
                Return ResourceManager.GetString("Case2ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die In den vorangehenden Systemen kommen Systemstahlbetondecken zum Einsatz ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case3ToolTip() As String
            Get
                Return ResourceManager.GetString("Case3ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Elemente die bei &lt;90°C nicht formbar sind, sollten geknickt eingesetzt und hinsichtlich ausreichender Lastabtragung und Dehnung bemessen werden ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case4ToolTip() As String
            Get
                Return ResourceManager.GetString("Case4ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Treppen werden aufgrund von Verformung nicht in den tragenden Kern eingespannt sondern beidseitig gelenkig gelagert. Sie benötigen entweder ein Schiebelager (siehe Case 6) oder eine Abfangkonstruktion (Fall 7) ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case5ToolTip() As String
            Get
                Return ResourceManager.GetString("Case5ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fingers Schiebelager sind gekennzeichnet als Max (0/0/1/0/0); vX (0/0/1; vZ (1/0/0/0/0). Empfohlener Mindestwert: 8 mm bei gegebener Längskraft ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case6ToolTip() As String
            Get
                Return ResourceManager.GetString("Case6ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fingers Delta L und L0 Ausgeklammert sind darin all diejenigen Formen enthalten, die die Erstellung einer Konstruktion/eines Aufbaus , der die generellen Regeln fürElementherstellung (90°C) befolgt erforderlich machen ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Case7ToolTip() As String
            Get
                Return ResourceManager.GetString("Case7ToolTip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Keine bautechnischen Nachweise nötig, da Systemstahlbetonfliese nur als Verlegefliese eingesetzt wird ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property CaseText() As String
            Get
                Return ResourceManager.GetString("CaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Composite width ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ComponentWidth() As String
            Get
                Return ResourceManager.GetString("ComponentWidth", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Concrete cover according to DIN 1045: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ConcreteCover() As String
            Get
                Return ResourceManager.GetString("ConcreteCover", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Click  &quot;Start New Calc&quot; to start calculation process ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ContinueText() As String
            Get
                Return ResourceManager.GetString("ContinueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Continuous ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Continuous() As String
            Get
                Return ResourceManager.GetString("Continuous", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Delete ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Delta b: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property DeltaB() As String
            Get
                Return ResourceManager.GetString("DeltaB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Delta l: ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property DeltaL() As String
            Get
                Return ResourceManager.GetString("DeltaL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The shear area was devided into many parts and it is very likely that you have to divide the shear area into more parts of horizontal bars cut a number of coupler bars and former supports ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property DevidedInManyParts() As String
            Get
                Return ResourceManager.GetString("DevidedInManyParts", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Error ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property ErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die F90 ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property F90() As String
            Get
                Return ResourceManager.GetString("F90", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Info ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property InfoText() As String
            Get
                Return ResourceManager.GetString("InfoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Insitu ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property InSituSlab() As String
            Get
                Return ResourceManager.GetString("InSituSlab", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die L0 ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property L0() As String
            Get
                Return ResourceManager.GetString("L0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Start New Calc ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property NewCalculation() As String
            Get
                Return ResourceManager.GetString("NewCalculation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die No ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die None ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Facade elements ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OneMeterElements() As String
            Get
                Return ResourceManager.GetString("OneMeterElements", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Facade elements and infills ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OneMeterElementsAndInfills() As String
            Get
                Return ResourceManager.GetString("OneMeterElementsAndInfills", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Facade elements and Modules ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property OneMeterElementsAndModules() As String
            Get
                Return ResourceManager.GetString("OneMeterElementsAndModules", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Plug-Ins ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property PlugIns() As String
            Get
                Return ResourceManager.GetString("PlugIns", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Punktstütze ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property PointSupport() As String
            Get
                Return ResourceManager.GetString("PointSupport", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Position exists ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property PositionExists() As String
            Get
                Return ResourceManager.GetString("PositionExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Preferred element slab ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property PrefElementSlab() As String
            Get
                Return ResourceManager.GetString("PrefElementSlab", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Price ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Price() As String
            Get
                Return ResourceManager.GetString("Price", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Price and Building Physics ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property PriceAndBuildingPhysics() As String
            Get
                Return ResourceManager.GetString("PriceAndBuildingPhysics", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Space ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Space() As String
            Get
                Return ResourceManager.GetString("Space", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die The indicated number of support areas is too large! ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property TheIndicatedNumberOfSupportAreasIsTooLarge() As String
            Get
                Return ResourceManager.GetString("TheIndicatedNumberOfSupportAreasIsTooLarge", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Vt ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property VT() As String
            Get
                Return ResourceManager.GetString("VT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Without ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Without() As String
            Get
                Return ResourceManager.GetString("Without", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Would you like to delete the marked Loads ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property WouldYouLikeToDeleteTheMarkedLoads() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToDeleteTheMarkedLoads", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Would you like to delete the marked Supports ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property WouldYouLikeToDeleteTheMarkedSupports() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToDeleteTheMarkedSupports", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
