' Holds the Case6 slab geometry, which extends the Case2 geometry with one length, LSt. Each
' override first runs the base logic and then handles LSt. The XML export and import chain onto
' the base results, and the dictionary copy/restore does the same.
Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.XML


<HitGeometry(2, "Case6", "All")>
<Serializable()> Public Class Case6SlabGeometrie
    Inherits Case2SlabGeometrie



#Region "Propeties"

    Private mLSt As Linear = Linear.Create(1.5, Linear.m)

    ''' <summary>Gets or sets the width of the strip
    ''' </summary>
    <System.Runtime.CompilerServices.IndexerName("LSt")>
    Default Public Overloads Property LSt(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me.mLSt.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' Returns early on an unchanged value, so PropertyChanged is raised only on a real
            ' change.
            If Me.mLSt.Value(unit) = value Then Return
            Me.mLSt.Value(unit) = value
            Me.OnPropertyChanged("LSt")
        End Set
    End Property


#End Region

#Region "Import/Export"
    Public Overrides Function GetXMLValues() As String
        ' LSt is written in millimetres after the base values with format "0.#", so the 1.5 m
        ' default is written as "1500".
        Return MyBase.GetXMLValues & ValueString("LSt", Me.mLSt.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' The base values are read first, then LSt in millimetres, with 500 passed to
        ' GetAttributes as the fallback.
        Me.mLSt.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("LSt"), "value", 500)
    End Sub

#End Region

#Region "Intefrace Implementation"
    ''' <summary>
    ''' Kopiert alle Werte in das Dictionary
    ''' </summary>
    Public Overrides Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)

        ' The key is built from CaseSlabGeomerie, not from this type. An existing entry is removed
        ' first because IDictionary.Add throws on a duplicate key.
        If (dictionary.Contains((GetType(CaseSlabGeomerie).ToString() & ".mLSt"))) Then
            dictionary.Remove((GetType(CaseSlabGeomerie).ToString() & ".mLSt"))
        End If
        dictionary.Add(GetType(CaseSlabGeomerie).ToString() & ".mLSt", Me.mLSt.Clone)

    End Sub

    ''' <summary>
    ''' Setzt alle Werte aus dem Dictionary
    ''' </summary>
    Public Overrides Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)

        ' If the key is absent, the current LSt is kept.
        If (dictionary.Contains(GetType(CaseSlabGeomerie).ToString() & ".mLSt")) Then Me.mLSt = CType(dictionary(GetType(CaseSlabGeomerie).ToString() & ".mLSt"), Linear).Clone
    End Sub
#End Region


End Class
