' Provides partial safety factors as load components. The abstract base tracks whether default
' values are in use, writes and reads the PartialSafetyFactor XML element, and raises change
' events named after the runtime type. Subclasses supply their factors through GetXML, SetXML and
' SetDefaultValues. PartialSafetyFactor_gp holds g and p with defaults 1.35 and 1.5 and carries
' them across a geometry case change through the dictionary methods, keyed on event names.
Imports System.ComponentModel

''' <summary>
''' This class has no HitLoadAttribute of its own, so the factory does not register it; only
''' subclasses with their own attribute are offered.
''' </summary>
<Serializable> MustInherit Public Class PartialSafetyFactor
    Implements SellaVia.Data.IDataXMLValues
    Implements SellaVia.Common.IModel
    Implements ILoadData
    Private _DefaultValues As Boolean = True
    Public Property DefaultValues() As Boolean
        Get
            Return Me._DefaultValues
        End Get
        Set(ByVal value As Boolean)
            ' Switching to True resets the factors through SetDefaultValues, which in
            ' PartialSafetyFactor_gp writes fields directly, so only the DefaultValues event is
            ' raised. Switching to False keeps the current factors.
            If Me._DefaultValues = value Then Return
            Me._DefaultValues = value
            If Me._DefaultValues Then
                Me.SetDefaultValues()
            End If
            Me.OnPropertyChanged("DefaultValues")
        End Set
    End Property

    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Return "<PartialSafetyFactor>" &
            SellaVia.XML.ValueString("DefaultValues", Me._DefaultValues.ToString) &
            Me.GetXML & "</PartialSafetyFactor>"
    End Function

    Protected Overridable Function GetXML() As String
        Return String.Empty
    End Function

    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        ' The argument is the enclosing node; without a PartialSafetyFactor child nothing changes.
        xmlNode = xmlNode.SelectSingleNode("PartialSafetyFactor")
        If xmlNode Is Nothing Then Return
        ' The flag is set without calling SetDefaultValues, so the factors read by SetXML stand
        ' even when the flag is True.
        Me._DefaultValues = SellaVia.XML.GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("DefaultValues"), "value", True)
        Me.SetXML(xmlNode)
    End Sub

    Protected Overridable Sub SetXML(xmlNode As System.Xml.XmlNode)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements SellaVia.Common.IModel.PropertyChanged
    Protected Sub OnPropertyChanged(info As String)
        ' The runtime type name is added as a prefix, so setting p on a PartialSafetyFactor_SIA
        ' raises "PartialSafetyFactor_SIA.p".
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Protected MustOverride Sub SetDefaultValues()

    Public Overridable Sub getValues(ByRef dictionary As System.Collections.IDictionary, args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues
        ' The key is built from the base type, so every subclass uses the same DefaultValues key.
        If dictionary.Contains(GetType(PartialSafetyFactor).ToString & "._DefaultValues") Then dictionary.Remove(GetType(PartialSafetyFactor).ToString & "._DefaultValues")
        dictionary.Add(GetType(PartialSafetyFactor).ToString & "._DefaultValues", Me._DefaultValues)
    End Sub

    Public Overridable Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        If dictionary.Contains(GetType(PartialSafetyFactor).ToString & "._DefaultValues") Then Me._DefaultValues = dictionary.Item(GetType(PartialSafetyFactor).ToString & "._DefaultValues")
    End Sub

End Class

''' <summary>
''' Range 3 sorts this class after LoadsSc. It applies to Case2 through Case6 and to the listed
''' design codes, matched exactly.
''' </summary>
<Serializable> <HitLoadAttribute(3, "Case2, Case3, Case4, Case5, Case6", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")>
Public Class PartialSafetyFactor_gp
    Inherits PartialSafetyFactor

    Protected _g As Double = 1.35

    Public Property g() As Double
        Get
            Return Me._g
        End Get
        Set(ByVal value As Double)
            If Me._g = value Then Return
            Me._g = value
            Me.OnPropertyChanged("g")
        End Set
    End Property
    Protected _p As Double = 1.5

    Public Property p() As Double
        Get
            Return Me._p
        End Get
        Set(ByVal value As Double)
            If Me._p = value Then Return
            Me._p = value
            Me.OnPropertyChanged("p")
        End Set
    End Property

    Protected _gDefault As Double = 1.35
    Protected _pDefault As Double = 1.5

    Public ReadOnly Property gDefault() As Double
        Get
            Return Me._gDefault
        End Get
    End Property
    Public ReadOnly Property pDefault() As Double
        Get
            Return Me._pDefault
        End Get
    End Property

    ''' <summary>
    ''' Field initializers have already run before this body, so g and p start from the default
    ''' fields. A subclass that changes a default must reassign the factor as well, as
    ''' PartialSafetyFactor_SIA does for g.
    ''' </summary>
    Sub New()
        Me._g = Me._gDefault
        Me._p = Me._pDefault
    End Sub

    Protected Overrides Sub SetDefaultValues()
        Me._g = Me._gDefault
        Me._p = Me._pDefault
    End Sub

    Protected Overrides Function GetXML() As String
        Return SellaVia.XML.ValueString("g", Me._g.ToString("0.####")) & SellaVia.XML.ValueString("p", Me._p.ToString("0.####"))
    End Function

    Protected Overrides Sub SetXML(xmlNode As System.Xml.XmlNode)
        Me._g = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("g"), "value", Me._gDefault)
        Me._p = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("p"), "value", Me._pDefault)
    End Sub

    Public Overrides Sub getValues(ByRef dictionary As System.Collections.IDictionary, args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' g and p are saved only for the event named "Geomentry.BeforeGeometryCaseChanging",
        ' compared case-insensitively; other events store just the base flag. The key uses
        ' PartialSafetyFactor_gp even on subclasses.
        If String.Equals(args.PropertyName, "Geomentry.BeforeGeometryCaseChanging", StringComparison.InvariantCultureIgnoreCase) Then
            If dictionary.Contains(GetType(PartialSafetyFactor_gp).ToString & "._g") Then dictionary.Remove(GetType(PartialSafetyFactor_gp).ToString & "._g")
            If dictionary.Contains(GetType(PartialSafetyFactor_gp).ToString & "._p") Then dictionary.Remove(GetType(PartialSafetyFactor_gp).ToString & "._p")
            dictionary.Add(GetType(PartialSafetyFactor_gp).ToString & "._g", Me._g)
            dictionary.Add(GetType(PartialSafetyFactor_gp).ToString & "._p", Me._p)
        End If
    End Sub
    Public Overrides Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        ' Restores g and p only on "Geomentry.GeometryCase", pairing with the save in getValues.
        ' The fields are set directly, so no events are raised.
        If String.Equals(args.PropertyName, "Geomentry.GeometryCase", StringComparison.InvariantCultureIgnoreCase) Then
            If dictionary.Contains(GetType(PartialSafetyFactor_gp).ToString & "._g") Then Me._g = dictionary.Item(GetType(PartialSafetyFactor_gp).ToString & "._g")
            If dictionary.Contains(GetType(PartialSafetyFactor_gp).ToString & "._p") Then Me._p = dictionary.Item(GetType(PartialSafetyFactor_gp).ToString & "._p")
        End If
    End Sub

End Class

''' <summary>
''' This class carries its own attribute because the factory ignores inherited ones. It has the same
''' Range and geometry cases as PartialSafetyFactor_gp, but with the SIA design codes.
''' </summary>
<Serializable> <HitLoadAttribute(3, "Case2, Case3, Case4, Case5, Case6", "SIA 162, SIA 262, SIA 262 HIT2")>
Public Class PartialSafetyFactor_SIA
    Inherits PartialSafetyFactor_gp

    ''' <summary>
    ''' The base constructor has already set g and p. The g default is then set to 1.35 and g
    ''' reassigned, while p keeps the inherited default of 1.5.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me._gDefault = 1.35
        Me._g = Me._gDefault
    End Sub

End Class
