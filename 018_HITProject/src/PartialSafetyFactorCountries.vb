' Country-specific partial safety factor sets, each keeping a current value and a stored default
' for every factor it adds. Constructors fill the defaults and copy them into the current fields,
' SetDefaultValues copies them back, and GetXML and SetXML write and read each factor as a named
' value node after the base class's own data. getValues and setValues work as a pair around a
' geometry case change. getValues stores the current factors in a shared dictionary under the
' declaring type's full name plus the field name, and setValues reads them back once the new case
' is set. Subclasses only replace defaults or add factors.
Imports SellaVia
Imports SellaVia.Measurement
Imports HIT.Project.Contracts

<Serializable()> _
<HitLoad(3, "Case1_1, Case1_2, Case2, Case3, Case4, Case5, Case6", "SWE, SWE HIT2")> _
Public Class PartialSafetyFactor_SWE
    Inherits PartialSafetyFactor_gp

#Region "Fields"

    'Snow Load Factor
    Protected _mueSnow As Double
    ''' <summary>
    ''' The default is fixed in the constructor and is the value that SetDefaultValues and a missing
    ''' mueSnow XML node fall back to.
    ''' </summary>
    Protected _mueSnowDefault As Double
    'Reliabiliy class
    Protected _SaftyClass As Byte
    ''' <summary>
    ''' The Byte default is 3 here, and GammaM maps any value other than 1 or 2, this default
    ''' included, to 1.2.
    ''' </summary>
    Protected _SaftyClassDefault As Byte

#End Region '//Fields

#Region "Properties"

    'Snow Laod Factor
    Public Property MueSnow() As Double
        Get
            Return _mueSnow
        End Get
        Set(value As Double)
            ' OnPropertyChanged is raised only on a real change, so writing the same value again
            ' notifies no listener; every setter in this file follows the same pattern.
            If _mueSnow <> value Then
                _mueSnow = value
                OnPropertyChanged("MueSnow")
            End If
        End Set
    End Property
    Public ReadOnly Property MueSnowDefault() As Double
        Get
            Return _mueSnowDefault
        End Get
    End Property
    Public Property SaftyClass() As Byte
        Get
            Return _SaftyClass
        End Get
        Set(value As Byte)
            If _SaftyClass <> value Then
                _SaftyClass = value
                OnPropertyChanged("SaftyClass")
            End If
        End Set
    End Property
    Public ReadOnly Property SaftyClassDefault() As Byte
        Get
            Return _SaftyClassDefault
        End Get
    End Property
    ''' <summary>
    ''' Derived on each read from the current safety class and never stored: class 1 gives 1.0,
    ''' class 2 gives 1.1, and 3 (the default), 0 or any other Byte gives 1.2. Changing SaftyClass
    ''' therefore changes GammaM, but only a "SaftyClass" notification is raised.
    ''' </summary>
    Public ReadOnly Property GammaM() As Double
        Get
            Select Case _SaftyClass
                Case 1
                    Return 1.0
                Case 2
                    Return 1.1
                Case Else
                    Return 1.2
            End Select
        End Get
    End Property

#End Region '//Properties

#Region "Constructor"

    ''' <summary>
    ''' MyBase.New runs first, so the country values written afterwards replace whatever the base
    ''' constructor left in _gDefault and _pDefault. _g and _p are then copied from them, so a new
    ''' object starts at g = 1.0 and p = 1.3.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Value refernced by Cstr in "Snow1.xml"
        _mueSnowDefault = 0.8
        _SaftyClassDefault = 3
        'Override default values
        _gDefault = 1.0
        _pDefault = 1.3
        _g = _gDefault
        _p = _pDefault
        _SaftyClass = _SaftyClassDefault
        _mueSnow = _mueSnowDefault
    End Sub

#End Region '//Constructor

#Region "Methods"

    ''' <summary>
    ''' The base resets its own factors first, then the snow factor and safety class return to their
    ''' stored defaults, 0.8 and 3, which no subclass here changes.
    ''' </summary>
    Protected Overrides Sub SetDefaultValues()
        MyBase.SetDefaultValues()
        _mueSnow = _mueSnowDefault
        _SaftyClass = _SaftyClassDefault
    End Sub

    ''' <summary>
    ''' The base XML comes first and the two SWE values are appended after it. mueSnow keeps at most
    ''' four decimals in the current culture's number format, so 0.83456 is written as 0.8346 and
    ''' 0.8 as 0.8.
    ''' </summary>
    Protected Overrides Function GetXML() As String
        Dim xmlString As String = ""

        xmlString &= MyBase.GetXML()
        xmlString &= XML.ValueString("mueSnow", _mueSnow.ToString("0.####"))
        xmlString &= XML.ValueString("SaftyClass", _SaftyClass.ToString())

        Return xmlString
    End Function

    ''' <summary>
    ''' Each node's value attribute is read with the stored default handed in as the fallback value,
    ''' so a document without mueSnow or SaftyClass nodes loads 0.8 and 3.
    ''' </summary>
    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        MyBase.SetXML(xmlNode)

        _mueSnow = XML.GetAttributes(xmlNode.SelectSingleNode("mueSnow"), "value", _mueSnowDefault)
        _SaftyClass = XML.GetAttributes(xmlNode.SelectSingleNode("SaftyClass"), "value", SaftyClassDefault)
    End Sub

    ''' <summary>
    ''' Bands s0 with exclusive upper bounds: s0 = 1.2 gives 0.6, s0 = 1.5 and s0 = 2.9 give 0.7,
    ''' and 3 or more gives 0.8. Zero and negative values fall in the first band.
    ''' </summary>
    Function Psi(s0 As Double) As Double
        Select Case s0
            Case Is < 1.5
                Return 0.6
            Case Is < 3
                Return 0.7
            Case Else
                Return 0.8
        End Select
    End Function

#Region "Dictionary"

    ''' <summary>
    ''' Dictionary;notifying object changes;
    ''' </summary>
    ''' <param name="dictionary">Dictionary will be changed</param>
    ''' <param name="args">EventArgs</param>
    ''' <remarks></remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' The base stores its own values first. Only the BeforeGeometryCaseChanging notification,
        ' compared ignoring case, stores anything. Any existing key is removed before Add, because
        ' IDictionary.Add throws on a duplicate key, so repeated case changes overwrite the
        ' snapshot instead of failing.
        MyBase.getValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) = True Then
            ' The key is built from GetType(PartialSafetyFactor_SWE), not the runtime type, so a
            ' PartialSafetyFactor_SWEEC2 instance writes and reads the same two keys as a plain
            ' SWE instance.
            If dictionary.Contains(GetType(PartialSafetyFactor_SWE).ToString & "._mueSnow") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_SWE).ToString & "._mueSnow")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_SWE).ToString & "._SaftyClass") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_SWE).ToString & "._SaftyClass")
            End If
            dictionary.Add(GetType(PartialSafetyFactor_SWE).ToString & "._mueSnow", _mueSnow)
            dictionary.Add(GetType(PartialSafetyFactor_SWE).ToString & "._SaftyClass", _SaftyClass)
        End If
    End Sub

    ''' <summary>
    ''' Values are restored only on the GeometryCase notification and only for keys that exist; a
    ''' field whose key is absent stays unchanged. Fields are written directly, so no
    ''' OnPropertyChanged is raised, and each stored Object is converted to Double or Byte on
    ''' assignment.
    ''' </summary>
    Public Overrides Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_SWE).ToString & "._mueSnow") = True Then
                _mueSnow = dictionary(GetType(PartialSafetyFactor_SWE).ToString & "._mueSnow")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_SWE).ToString & "._SaftyClass") = True Then
                _SaftyClass = dictionary(GetType(PartialSafetyFactor_SWE).ToString & "._SaftyClass")
            End If
        End If
    End Sub
#End Region '//Dictionary

#End Region '//Methods

End Class

''' <summary>
''' Same factors as the SWE set but with different g and p defaults. It adds no fields and inherits
''' all XML and dictionary handling, including the SWE dictionary keys.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case1_1, Case1_2, Case2, Case3, Case4, Case5, Case6", "SWE EC2 HIT2")> _
Public Class PartialSafetyFactor_SWEEC2
    Inherits PartialSafetyFactor_SWE

    ''' <summary>
    ''' The SWE constructor has already run, so only _gDefault and _pDefault change, to 1.35 and
    ''' 1.5, and are copied into _g and _p. The two reassignments after that leave the safety class
    ''' at 3 and the snow factor at 0.8.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Value refernced by Cstr in "Snow1.xml"
        'Override default values
        _gDefault = 1.35
        _pDefault = 1.5
        _g = _gDefault
        _p = _pDefault
        _SaftyClass = _SaftyClassDefault
        _mueSnow = _mueSnowDefault

    End Sub

End Class


#Region "Netherlands"
''' <summary>
''' Netherlands set with two extra factors, gg and mf, handled like the SWE extras: a default plus a
''' current value, one XML node each, and dictionary keys under the PartialSafetyFactor_NL type
''' name.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case2, Case3, Case4, Case5, Case6", "NL")> _
Public Class PartialSafetyFactor_NL
    Inherits PartialSafetyFactor_gp

#Region "Fields"
    'Tijd perioden variabele belasting sneeuw
    Private _gg As Double
    Private _ggDefault As Double
    'Reductie factor sneeuwbelasting
    Private _mf As Double
    Private _mfDefault As Double

#End Region '//Fields

#Region "Properties"

    Public Property gg As Double
        Get
            Return _gg
        End Get
        Set(value As Double)
            If _gg <> value Then
                _gg = value
                OnPropertyChanged("gg")
            End If
        End Set
    End Property
    Public ReadOnly Property ggDefault() As Double
        Get
            Return _ggDefault
        End Get
    End Property

    Public Property mf As Double
        Get
            Return _mf
        End Get
        Set(value As Double)
            If _mf <> value Then
                _mf = value
                OnPropertyChanged("mf")
            End If
        End Set
    End Property
    Public ReadOnly Property mfDefault() As Double
        Get
            Return _mfDefault
        End Get
    End Property



#End Region '//Properties

#Region "Constructor"

    'Default values refernced by Cstr in "Snow1.xml"
    Public Sub New()
        'Value refernced by Cstr
        _ggDefault = 1.35
        _mfDefault = 0.5
        _gDefault = 1.2
        _pDefault = 1.5
        ' All four defaults are set before any current value is copied, so _g, _p, _gg and _mf
        ' start at 1.2, 1.5, 1.35 and 0.5.
        _g = _gDefault
        _p = _pDefault
        _gg = _ggDefault
        _mf = _mfDefault
    End Sub

#End Region '//Constructor

#Region "Methods"

    ''' <summary>
    ''' The base resets first, then gg and mf return to 1.35 and 0.5.
    ''' </summary>
    Protected Overrides Sub SetDefaultValues()
        MyBase.SetDefaultValues()
        _gg = _ggDefault
        _mf = _mfDefault
    End Sub

    ''' <summary>
    ''' gg and mf follow the base XML in that order, each with at most four decimals.
    ''' PartialSafetyFactor_NLHIT2 appends Psi after them.
    ''' </summary>
    Protected Overrides Function GetXML() As String
        Dim xmlString As String = ""
        xmlString &= MyBase.GetXML()
        xmlString &= XML.ValueString("gg", _gg.ToString("0.####"))
        xmlString &= XML.ValueString("mf", _mf.ToString("0.####"))
        Return xmlString
    End Function

    ''' <summary>
    ''' Node names must match those GetXML writes exactly, because SelectSingleNode matches names
    ''' case-sensitively. A missing node leaves the field at the default passed in.
    ''' </summary>
    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        MyBase.SetXML(xmlNode)
        _gg = XML.GetAttributes(xmlNode.SelectSingleNode("gg"), "value", _ggDefault)
        _mf = XML.GetAttributes(xmlNode.SelectSingleNode("mf"), "value", _mfDefault)
    End Sub

#Region "Dictionary"

    ''' <summary>
    ''' Dictionary;notifying object changes;
    ''' </summary>
    ''' <param name="dictionary">Dictionary will be changed</param>
    ''' <param name="args">EventArgs</param>
    ''' <remarks></remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' Same snapshot pattern as the SWE set: on BeforeGeometryCaseChanging, stale gg and mf
        ' entries are removed and the current ones added after the base has stored its values.
        MyBase.getValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_NL).ToString & "._gg") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_NL).ToString & "._gg")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_NL).ToString & "._mf") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_NL).ToString & "._mf")
            End If
            dictionary.Add(GetType(PartialSafetyFactor_NL).ToString & "._gg", _gg)
            dictionary.Add(GetType(PartialSafetyFactor_NL).ToString & "._mf", _mf)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of getValues: the base restores first, then gg and mf are copied back when their
    ''' keys exist, without change notification.
    ''' </summary>
    Public Overrides Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_NL).ToString & "._gg") = True Then
                _gg = dictionary(GetType(PartialSafetyFactor_NL).ToString & "._gg")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_NL).ToString & "._mf") = True Then
                _mf = dictionary(GetType(PartialSafetyFactor_NL).ToString & "._mf")
            End If
        End If
    End Sub
#End Region '//Dictionary

#End Region '//Methods

End Class

''' <summary>
''' Extends the Netherlands set by one Psi factor. gg, mf, g and p and their handling come from
''' PartialSafetyFactor_NL and the classes above it.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case2, Case3, Case4, Case5, Case6", "NL HIT2")> _
Public Class PartialSafetyFactor_NLHIT2
    Inherits PartialSafetyFactor_NL

#Region "Fields"

    Private _Psi As Double
    Private _PsiDefault As Double

#End Region '//Fields

#Region "Properties"

    ''' <summary>
    ''' A stored, user-editable value, separate from the banded Psi(s0) function of the SWE set.
    ''' </summary>
    Public Property Psi As Double
        Get
            Return _Psi
        End Get
        Set(value As Double)
            If _Psi <> value Then
                _Psi = value
                OnPropertyChanged("Psi")
            End If
        End Set
    End Property
    Public ReadOnly Property psiDefault() As Double
        Get
            Return _PsiDefault
        End Get
    End Property

#End Region '//Properties

#Region "Constructor"

    ''' <summary>
    ''' The NL constructor runs implicitly before this body, so only Psi is set up here, starting at
    ''' 0.4.
    ''' </summary>
    Public Sub New()
        _PsiDefault = 0.4
        _PsiDefault = 0.4
        _Psi = _PsiDefault
    End Sub

#End Region '//Constructor

#Region "Methods"

    ''' <summary>
    ''' Chained after the NL reset, so one call returns gg, mf and Psi (0.4) to their defaults along
    ''' with whatever the base resets.
    ''' </summary>
    Protected Overrides Sub SetDefaultValues()
        MyBase.SetDefaultValues()
        _Psi = _PsiDefault
    End Sub


    ''' <summary>
    ''' The resulting order is base values, gg, mf, then Psi. SetXML looks nodes up by name, so
    ''' reading does not depend on this order.
    ''' </summary>
    Protected Overrides Function GetXML() As String
        Return MyBase.GetXML & XML.ValueString("Psi", _Psi.ToString("0.####"))
    End Function

    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        MyBase.SetXML(xmlNode)
        _Psi = XML.GetAttributes(xmlNode.SelectSingleNode("Psi"), "value", _PsiDefault)
    End Sub
#End Region '//Methods

#Region "Dictionary"

    ''' <summary>
    ''' Dictionary;notifying object changes;
    ''' </summary>
    ''' <param name="dictionary">Dictionary will be changed</param>
    ''' <param name="args">EventArgs</param>
    ''' <remarks></remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' Psi is stored under the PartialSafetyFactor_NLHIT2 key, while the base call keeps gg and
        ' mf under their PartialSafetyFactor_NL keys.
        MyBase.getValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_NLHIT2).ToString & "._Psi") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_NLHIT2).ToString & "._Psi")
            End If
            dictionary.Add(GetType(PartialSafetyFactor_NLHIT2).ToString & "._Psi", _Psi)
        End If
    End Sub

    ''' <summary>
    ''' Psi is restored only if getValues stored it earlier; otherwise the current value is kept.
    ''' </summary>
    Public Overrides Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_NLHIT2).ToString & "._Psi") = True Then
                _Psi = dictionary(GetType(PartialSafetyFactor_NLHIT2).ToString & "._Psi")
            End If
        End If
    End Sub

#End Region '//Dictionary

End Class

#End Region '//Netherlands

#Region "Panlevy"

''' <summary>
''' Polish set of six factors that derives from PartialSafetyFactor rather than
''' PartialSafetyFactor_gp. Every factor has a stored default and the same notify-on-change setter.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case2, Case3, Case4, Case5, Case6", "PL, PL HIT2")> _
Public Class PartialSafetyFactor_PL
    Inherits PartialSafetyFactor

#Region "Fields"

    ''' <summary>
    ''' Current values. They are written by the property setters, SetXML, SetDefaultValues and
    ''' setValues; the Default fields below are written only in constructors.
    ''' </summary>
    Protected _gSlab As Double
    Protected _Cover As Double
    Protected _Balustrade As Double
    Protected _pSlab As Double
    Protected _mR As Double
    Protected _exLineLoads As Double

    'Default values
    Protected _gSlabDefault As Double
    Protected _CoverDefault As Double
    Protected _BalustradeDefault As Double
    Protected _pSlabDefault As Double
    Protected _mRDefault As Double
    Protected _exLineLoadsDefault As Double

#End Region '//Fields

#Region "Properties"


    Public Property gSlab As Double
        Get
            Return _gSlab
        End Get
        Set(value As Double)
            If _gSlab <> value Then
                _gSlab = value
                OnPropertyChanged("gSlab")
            End If
        End Set
    End Property
    Public Property Cover As Double
        Get
            Return _Cover
        End Get
        Set(value As Double)
            If _Cover <> value Then
                _Cover = value
                OnPropertyChanged("Cover")
            End If
        End Set
    End Property
    Public Property Balustrade As Double
        Get
            Return _Balustrade
        End Get
        Set(value As Double)
            If _Balustrade <> value Then
                _Balustrade = value
                OnPropertyChanged("Balustrade")
            End If
        End Set
    End Property
    Public Property pSlab As Double
        Get
            Return _pSlab
        End Get
        Set(value As Double)
            If _pSlab <> value Then
                _pSlab = value
                OnPropertyChanged("pSlab")
            End If
        End Set
    End Property
    Public Property mR As Double
        Get
            Return _mR
        End Get
        Set(value As Double)
            If _mR <> value Then
                _mR = value
                OnPropertyChanged("mR")
            End If
        End Set
    End Property
    Public Property ExLineLoads As Double
        Get
            Return _exLineLoads
        End Get
        Set(value As Double)
            If _exLineLoads <> value Then
                _exLineLoads = value
                OnPropertyChanged("ExLineLoads")
            End If
        End Set
    End Property

    Public ReadOnly Property gSlabDefault As Double
        Get
            Return _gSlabDefault
        End Get
    End Property
    Public ReadOnly Property CoverDefault As Double
        Get
            Return _CoverDefault
        End Get
    End Property
    Public ReadOnly Property BalustradeDefault As Double
        Get
            Return _BalustradeDefault
        End Get
    End Property
    Public ReadOnly Property pSlabDefault As Double
        Get
            Return _pSlabDefault
        End Get
    End Property
    Public ReadOnly Property mRDefault As Double
        Get
            Return _mRDefault
        End Get
    End Property
    Public ReadOnly Property exLineLoadsDefault As Double
        Get
            Return _exLineLoadsDefault
        End Get
    End Property

#End Region '//Properties

#Region "Constructor"

    ''' <summary>
    ''' gSlab starts at 1.1 and the other five factors at 1.3; PartialSafetyFactor_CZ lowers two of
    ''' them after this runs.
    ''' </summary>
    Public Sub New()
        _gSlabDefault = 1.1
        _CoverDefault = 1.3
        _BalustradeDefault = 1.3
        _pSlabDefault = 1.3
        _mRDefault = 1.3
        _exLineLoadsDefault = 1.3

        _gSlab = _gSlabDefault
        _Cover = _CoverDefault
        _Balustrade = _BalustradeDefault
        _pSlab = _pSlabDefault
        _mR = _mRDefault
        _exLineLoads = _exLineLoadsDefault
    End Sub

#End Region '//Constructor

#Region "Methods"

    ''' <summary>
    ''' The output consists of exactly these six value nodes in this order, with no base XML in
    ''' front, each formatted to at most four decimals.
    ''' </summary>
    Protected Overrides Function GetXML() As String
        Dim xmlString As String
        xmlString = XML.ValueString("gSlab", _gSlab.ToString("0.####"))
        xmlString &= XML.ValueString("Cover", _Cover.ToString("0.####"))
        xmlString &= XML.ValueString("Balustrade", _Balustrade.ToString("0.####"))
        xmlString &= XML.ValueString("pSlab", _pSlab.ToString("0.####"))
        xmlString &= XML.ValueString("mR", _mR.ToString("0.####"))
        xmlString &= XML.ValueString("ExLineLoads", _exLineLoads.ToString("0.####"))
        Return xmlString
    End Function

    ''' <summary>
    ''' The node name ExLineLoads differs in case from the field name and must stay identical to the
    ''' name GetXML writes, because lookup is case-sensitive. A missing node falls back to the
    ''' matching default.
    ''' </summary>
    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        _gSlab = XML.GetAttributes(xmlNode.SelectSingleNode("gSlab"), "value", _gSlabDefault)
        _Cover = XML.GetAttributes(xmlNode.SelectSingleNode("Cover"), "value", _CoverDefault)
        _Balustrade = XML.GetAttributes(xmlNode.SelectSingleNode("Balustrade"), "value", _BalustradeDefault)
        _pSlab = XML.GetAttributes(xmlNode.SelectSingleNode("pSlab"), "value", _pSlabDefault)
        _mR = XML.GetAttributes(xmlNode.SelectSingleNode("mR"), "value", _mRDefault)
        _exLineLoads = XML.GetAttributes(xmlNode.SelectSingleNode("ExLineLoads"), "value", _exLineLoadsDefault)
    End Sub

    ''' <summary>
    ''' All six factors are restored from their defaults, so a PartialSafetyFactor_CZ instance
    ''' resets Balustrade and ExLineLoads to its own 1.2.
    ''' </summary>
    Protected Overrides Sub SetDefaultValues()
        _gSlab = _gSlabDefault
        _Cover = _CoverDefault
        _Balustrade = _BalustradeDefault
        _pSlab = _pSlabDefault
        _mR = _mRDefault
        _exLineLoads = _exLineLoadsDefault
    End Sub

#Region "Dictionary"
    ''' <summary>
    ''' Dictionary;notifying object changes;
    ''' </summary>
    ''' <param name="dictionary">Dictionary will be changed</param>
    ''' <param name="args">EventArgs</param>
    ''' <remarks>Pstr properties will be released after countinus load case changing. Pstr properties values will be added to dictionary with "PartialSafetyFactor_PL._gSlab_..." key.
    ''' </remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' After the base stores its values, all six factors are saved on
        ' BeforeGeometryCaseChanging. Each key is removed first, since Add would throw on a key
        ' left over from an earlier case change.
        MyBase.getValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._gSlab") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._gSlab")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._Cover") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._Cover")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._Balustrade") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._Balustrade")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._pSlab") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._pSlab")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._mR") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._mR")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._exLineLoads") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_PL).ToString & "._exLineLoads")
            End If
            ' Keys use the PartialSafetyFactor_PL type name, so a PartialSafetyFactor_CZ instance
            ' stores and reads the same six keys.
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._gSlab", _gSlab)
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._Cover", _Cover)
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._Balustrade", _Balustrade)
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._pSlab", _pSlab)
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._mR", _mR)
            dictionary.Add(GetType(PartialSafetyFactor_PL).ToString & "._exLineLoads", _exLineLoads)
        End If
    End Sub

    ''' <summary>
    ''' Dictionary;PartialSafetyFactor_PL properties will be assigned after PartialSafetyFactor_PL dictionary keys contains;
    ''' </summary>
    ''' <param name="dictionary">Dictionary</param>
    ''' <param name="args">Event Args</param>
    ''' <remarks>PartialSafetyFactor_PL properties values will be obtained from dictionary by "PartialSafetyFactor_PL._gSlab_..." key.
    ''' </remarks>
    Public Overrides Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' Only keys that are present are copied back, each converted from Object to Double. The
        ' fields change without OnPropertyChanged.
        MyBase.setValues(dictionary, args)

        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._gSlab") = True Then
                _gSlab = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._gSlab")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._Cover") = True Then
                _Cover = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._Cover")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._Balustrade") = True Then
                _Balustrade = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._Balustrade")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._pSlab") = True Then
                _pSlab = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._pSlab")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._mR") = True Then
                _mR = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._mR")
            End If
            If dictionary.Contains(GetType(PartialSafetyFactor_PL).ToString & "._exLineLoads") = True Then
                _exLineLoads = dictionary(GetType(PartialSafetyFactor_PL).ToString & "._exLineLoads")
            End If
        End If
    End Sub
#End Region '//Dictionary

#End Region '//Methods

End Class

''' <summary>
''' Czech set, identical to the Polish one except for two defaults.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case2, Case3, Case4, Case5, Case6", "CZ, CZ HIT2, CZ EC2 HIT2")> _
Public Class PartialSafetyFactor_CZ
    Inherits PartialSafetyFactor_PL


    ''' <summary>
    ''' The PL constructor runs first and sets every factor. Here the Balustrade and ExLineLoads
    ''' defaults drop from 1.3 to 1.2 and their current values follow, while gSlab stays at 1.1 and
    ''' the rest at 1.3.
    ''' </summary>
    Public Sub New()
        _BalustradeDefault = 1.2
        _Balustrade = _BalustradeDefault
        _exLineLoadsDefault = 1.2
        _exLineLoads = _exLineLoadsDefault

    End Sub

End Class

#End Region '//Panlevy

#Region "US"

''' <summary>
''' US set that adds one snow factor to the inherited g and p, with defaults 1.2, 1.6 and 0.5.
''' </summary>
<Serializable()> _
<HitLoad(3, "Case2, Case3, Case4, Case5, Case6", "US HIT2")> _
Public Class PartialSafetyFactor_US
    Inherits PartialSafetyFactor_gp

#Region "Datafield"

    Protected _Snow As Double
    ''' <summary>
    ''' The default has no public property; it is only copied into _Snow at construction and handed
    ''' to SetXML as the fallback value.
    ''' </summary>
    Protected _SnowDefault As Double

#End Region '/Datafield

#Region "Constructor"

    Public Sub New()
        _gDefault = 1.2
        _g = _gDefault
        _pDefault = 1.6
        _p = _pDefault
        _SnowDefault = 0.5
        _Snow = _SnowDefault
    End Sub

#End Region '//Constructor

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the partial saftey factor for snow load (p)
    ''' </summary>
    ''' <value>The partial saftey factor for snow load</value>
    ''' <returns>The partial saftey factor for snow load</returns>
    ''' <remarks></remarks>
    Public Property Snow() As Double
        Get
            Return _Snow
        End Get
        Set(value As Double)
            If _Snow <> value Then
                _Snow = value
                OnPropertyChanged("Snow")
            End If
        End Set
    End Property

#End Region '//Properties

#Region "Methods"

    ''' <summary>
    ''' Snow is appended after the base XML with at most four decimals.
    ''' </summary>
    Protected Overrides Function GetXML() As String
        Return MyBase.GetXML() & XML.ValueString("Snow", _Snow.ToString("0.####"))
    End Function

    ''' <summary>
    ''' Unlike the other sets, the loaded value goes through the Snow property, so loading a value
    ''' that differs from the current one raises OnPropertyChanged("Snow").
    ''' </summary>
    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        MyBase.SetXML(xmlNode)
        Snow = XML.GetAttributes(xmlNode.SelectSingleNode("Snow"), "value", _SnowDefault)
    End Sub

#Region "Dictionary"

    ''' <summary>
    ''' Dictionary;notifying object changes;
    ''' </summary>
    ''' <param name="dictionary">Dictionary will be changed</param>
    ''' <param name="args">EventArgs</param>
    ''' <remarks></remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        ' On BeforeGeometryCaseChanging, Snow is saved under the PartialSafetyFactor_US key after
        ' the base's own values.
        MyBase.getValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_US).ToString & "._Snow") = True Then
                dictionary.Remove(GetType(PartialSafetyFactor_US).ToString & "._Snow")
            End If
            dictionary.Add(GetType(PartialSafetyFactor_US).ToString & "._Snow", _Snow)
        End If
    End Sub

    ''' <summary>
    ''' The field is assigned directly, so a restored Snow raises no change notification, unlike the
    ''' SetXML path.
    ''' </summary>
    Public Overrides Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) = True Then
            If dictionary.Contains(GetType(PartialSafetyFactor_US).ToString & "._Snow") = True Then
                _Snow = dictionary(GetType(PartialSafetyFactor_US).ToString & "._Snow")
            End If
        End If
    End Sub

#End Region '//Dictionary

#End Region '//Methods

End Class

#End Region '//US
