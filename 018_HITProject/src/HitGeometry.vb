' Holds a geometry case name plus the component objects that apply to it, chosen by
' HitGeometryFactory for a design code and that case. The factory's shared constructor discovers
' once every IGeoData type tagged with HitGeometryAttribute, ordered by Range. FillList then
' filters those types by the attribute's case and code strings. Geomentry forwards each
' component's PropertyChanged as its own, and writes itself and its components to XML and back.
' FillComponentList must run after GeometryCase is set and before SetXMLValues; SetXMLValues reads
' values into the existing components but never rebuilds the list.
Imports System.Reflection
Imports System.ComponentModel
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Resources
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))>
Public Class Geomentry
    Implements SellaVia.Common.IModel
    Implements SellaVia.Data.IDataXMLValues

    Private _GeometryCase As String = String.Empty
    ''' <summary>
    ''' Nothing until FillComponentList receives a non-empty code and case; GetXMLValues,
    ''' SetXMLValues and GetComponent check for that.
    ''' </summary>
    Private _Components As CloneList(Of IGeoData)

    Public Property GeometryCase() As String
        Get
            Return Me._GeometryCase
        End Get
        Set(ByVal value As String)
            ' Two events surround the change: "Geomentry.BeforeGeometryCaseChanging" fires while
            ' the old case is still stored, then "Geomentry.GeometryCase". Setting the case does
            ' not refresh Components.
            If Me._GeometryCase <> value Then
                Me.OnPropertyChanged("BeforeGeometryCaseChanging")
                Me._GeometryCase = value
                Me.OnPropertyChanged("GeometryCase")
            End If
        End Set
    End Property

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public ReadOnly Property Components() As List(Of IGeoData)
        Get
            Return Me._Components
        End Get
    End Property
    ''' <summary>
    ''' Handlers come off the old components before the list is cleared, so replaced components stop
    ''' raising events through this model.
    ''' </summary>
    Public Sub FillComponentList(designCode As String)
        If Not _Components Is Nothing Then
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf _Components(i) Is IModel Then
                    RemoveHandler CType(_Components(i), IModel).PropertyChanged, AddressOf Me.Geometry_PropertyChanged
                End If
            Next
            _Components.Clear()
        End If

        ' FillList returns Nothing when the code or the case is empty, which leaves Components
        ' Nothing. Otherwise its list holds the factory's cached instances, and the model keeps
        ' the Clone of it.
        _Components = HitGeometryFactory.FillList(designCode, _GeometryCase)
        If Not _Components Is Nothing Then
            _Components = _Components.Clone
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf _Components(i) Is IModel Then
                    AddHandler CType(_Components(i), IModel).PropertyChanged, AddressOf Me.Geometry_PropertyChanged
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Built by concatenation: a Geometry element holding the case value, then each component's own
    ''' fragment in list order. Every component must implement IDataXMLValues, or the cast throws.
    ''' With no list, only the case is written.
    ''' </summary>
    Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim Ausgabe As String = String.Empty

        Ausgabe &= "<Geometry>"
        Ausgabe &= XML.ValueString("GeometryCase", Me._GeometryCase)
        If Not Me._Components Is Nothing Then
            For i As Integer = 0 To Me._Components.Count - 1
                Ausgabe &= CType(Me._Components(i), IDataXMLValues).GetXMLValues
            Next
        End If
        Ausgabe &= "</Geometry>"
        Return Ausgabe
    End Function

    ''' <summary>
    ''' Expects a node that contains a Geometry child. The case is set through the property, so both
    ''' change events fire.
    ''' </summary>
    Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        Dim xn As System.Xml.XmlNode
        If xmlNode Is Nothing = False Then
            xn = xmlNode.SelectSingleNode("Geometry")
            Me.GeometryCase = XML.GetAttributes(Of String)(xn.SelectSingleNode("GeometryCase"), "value", "")
            ' Without a design code or case there is no list, and nothing more to read.
            If _Components Is Nothing Then Exit Sub
            ' Handlers move from the current items to the items of the cloned list, so each
            ' component that reads values below is one this model listens to.
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf _Components(i) Is IModel Then
                    RemoveHandler CType(_Components(i), IModel).PropertyChanged, AddressOf Me.Geometry_PropertyChanged
                End If
            Next
            _Components = Me._Components.Clone
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf _Components(i) Is IModel Then
                    AddHandler CType(_Components(i), IModel).PropertyChanged, AddressOf Me.Geometry_PropertyChanged
                End If
            Next
            For i As Integer = 0 To Me._Components.Count - 1
                ' Every component gets the same Geometry node and picks out its own values.
                CType(Me._Components(i), IDataXMLValues).SetXMLValues(xn)
            Next
        End If


    End Sub

    ''' <summary>
    ''' First component assignable to T, in the factory's Range order. Returns Nothing when the list
    ''' is Nothing or nothing matches.
    ''' </summary>
    Public Function GetComponent(Of T)() As IGeoData
        If Me._Components Is Nothing Then
            Return Nothing
        End If
        For i As Integer = 0 To Me._Components.Count - 1
            If TypeOf Me._Components(i) Is T Then
                Return Me._Components(i)
            End If
        Next
        Return Nothing
    End Function
    Public Function GetComponentObject(Of T As IGeoData)() As T
        Return CType(GetComponent(Of T)(), T)
    End Function
    ''' <summary>
    ''' Forwards the component's sender and arguments unchanged, so listeners see the component as
    ''' sender and a name without the Geomentry prefix.
    ''' </summary>
    Private Sub Geometry_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Me.OnPropertyChanged(sender, e)
    End Sub
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Prefixes the runtime type name; for this class, "GeometryCase" becomes
    ''' "Geomentry.GeometryCase".
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub
End Class


Public Class HitGeometryFactory

    Private Shared mAvailableCases As New List(Of IGeoData)
    Sub New()

    End Sub
    ''' <summary>
    ''' Runs once, before the class is first used. It scans the assembly of HITGeometryCase for
    ''' types with an interface named IGeoData and a HitGeometryAttribute, makes one instance of
    ''' each, and keeps them in ascending Range.
    ''' </summary>
    Shared Sub New()
        Dim f As Type
        Dim t As Object()
        For Each f In GetType(HITGeometryCase).Assembly.GetTypes
            If f.GetInterface("IGeoData") Is Nothing = False Then
                'Try to find all types and create instance
                t = f.GetCustomAttributes(GetType(HitGeometryAttribute), False)
                If t.Length > 0 Then
                    Dim obj = CType(t(0), HitGeometryAttribute)
                    Dim item As IGeoData = Activator.CreateInstance(f)
                    ''可用的Code 按照HitGeometryAttribute 的Range排序
                    If HitGeometryFactory.mAvailableCases.Count = 0 Then
                        HitGeometryFactory.mAvailableCases.Add(item)
                    Else
                        For i As Integer = 0 To HitGeometryFactory.mAvailableCases.Count - 1
                            t = HitGeometryFactory.mAvailableCases(i).GetType.GetCustomAttributes(GetType(HitGeometryAttribute), False)
                            Dim a = CType(t(0), HitGeometryAttribute)
                            ' The comparison is strictly less-than, so an equal Range lands after
                            ' those already present. Example: with [1, 3], a new 3 finds no slot
                            ' and is appended, giving [1, 3, 3]; a new 2 is inserted at index 1.
                            If obj.Range < a.Range Then
                                HitGeometryFactory.mAvailableCases.Insert(i, item)
                                Exit For
                            End If
                        Next
                        '未知原因三次重载函数IndexOf有问题，暂用Contains代替
                        If HitGeometryFactory.mAvailableCases.Contains(item) = False Then
                            HitGeometryFactory.mAvailableCases.Add(item)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when either argument is empty. Otherwise it returns a new list, possibly
    ''' empty, holding the same cached objects whose attribute accepts both case and code, still in
    ''' Range order.
    ''' </summary>
    Shared Function FillList(designCode As String, geometryCase As String) As CloneList(Of IGeoData)
        Dim newList As New CloneList(Of IGeoData)
        Dim DesignCodeOK As Boolean
        Dim GeoCaseOK As Boolean
        If geometryCase.Length = 0 Or designCode.Length = 0 Then
            Return Nothing
        End If

        For i As Integer = 0 To mAvailableCases.Count - 1
            Dim Attrib As HitGeometryAttribute = CType(mAvailableCases(i).GetType.GetCustomAttributes(GetType(HitGeometryAttribute), False)(0), HitGeometryAttribute)
            'Geometry testing
            GeoCaseOK = False
            ' Each attribute string takes one of three forms. Exactly "All" accepts everything. A
            ' comma list without "All" or "\-" accepts only the listed names. Anything else starts
            ' by accepting and rejects the segments separated by "\-".
            If Attrib.GeometryCases.Trim.Equals("All") Then
                GeoCaseOK = True
            ElseIf Attrib.GeometryCases.IndexOf("All") < 0 And Attrib.GeometryCases.IndexOf("\-") < 0 Then
                For Each strTestItem As String In Attrib.GeometryCases.Split(CType(",", Char))
                    If (geometryCase.Equals(strTestItem.Trim)) Then
                        GeoCaseOK = True
                        Exit For
                    End If
                Next
            Else
                GeoCaseOK = True
                For Each strTestItem As String In Attrib.GeometryCases.Replace("\-", "^").Split(CType("^", Char))
                    If (geometryCase.Equals(strTestItem.Trim)) Then
                        GeoCaseOK = False
                        Exit For
                    End If
                Next
                ' A case is rejected only on an exact trimmed match. For example, with
                ' "All\-C1\-C2", "C1" is rejected and "C3" is accepted.
            End If

            'Codetesting
            DesignCodeOK = False
            ' Design codes use the same three forms. Example: "X, Y" splits into "X" and " Y", so
            ' after trimming, the code "Y" is accepted and "Z" is not.
            If Attrib.DesignCodes.Trim.Equals("All") Then
                DesignCodeOK = True
            ElseIf Attrib.DesignCodes.IndexOf("All") < 0 And Attrib.DesignCodes.IndexOf("\-") < 0 Then
                For Each strTestItem As String In Attrib.DesignCodes.Split(CType(",", Char))
                    If (designCode.Equals(strTestItem.Trim)) Then
                        DesignCodeOK = True
                        Exit For
                    End If
                Next
            Else
                DesignCodeOK = True
                Dim item = Attrib.DesignCodes.Replace("\-", "^").Split(CType("^", Char))
                For Each strTestItem As String In item
                    If (designCode.Equals(strTestItem.Trim)) Then
                        DesignCodeOK = False
                        Exit For
                    End If
                Next
            End If

            ' Comparison binds tighter than And, so both flags must be True.
            If DesignCodeOK And GeoCaseOK = True Then
                newList.Add(HitGeometryFactory.mAvailableCases(i))
            End If
        Next
        Return newList
    End Function
End Class
