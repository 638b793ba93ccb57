' Geometry case service. On construction it uses reflection over its own assembly to find each
' type that implements an interface named IGeometryCase and carries a HitGeometryCaseAttribute
' with Indicate set. It creates one instance of each such type and keeps them ordered by the
' attribute's Range. The current case starts as Nothing and is chosen either directly through
' GeometryCase or by ID through SetGeometryCaseAsString. Both paths end in the property setter,
' which raises GeometryCaseChanged only when the held instance actually changes.
Imports System.Linq
Imports SellaVia.Common

Public Class HITGeometryCase
    Implements IGeometryCaseService

    Private mAvailableCases As New List(Of IGeometryCase)
    Private mGeometryCase As IGeometryCase = Nothing

    Public Event GeometryCaseChanged As GeometryCaseChangedHandler Implements IGeometryCaseService.GeometryCaseChanged
    '''<inheritdoc/>
    ReadOnly Property Name As String Implements IService.Name
        Get
            ' Reports the runtime type name, so a derived class reports its own name.
            Return Me.GetType.Name
        End Get
    End Property


    Public ReadOnly Property AvailableCases As List(Of IGeometryCase) Implements IGeometryCaseService.AvailableCases
        Get
            Return mAvailableCases
        End Get
    End Property

    Public Property GeometryCase As IGeometryCase Implements IGeometryCaseService.GeometryCase
        Get
            Return mGeometryCase
        End Get
        Set(value As IGeometryCase)


            ' Reference comparison: assigning the instance already held raises no event, while
            ' switching to Nothing or to another instance does.
            If mGeometryCase IsNot value Then

                mGeometryCase = value

                Me.OnGeometryCaseChanged()
            End If


        End Set
    End Property

    ''' <summary>
    ''' Linear search for the first available case whose ID equals newCode. If none matches, it
    ''' throws and the current case stays unchanged.
    ''' </summary>
    Public Sub SetGeometryCaseAsString(ByVal newCode As String) Implements IGeometryCaseService.SetGeometryCaseAsString
        For i = 0 To mAvailableCases.Count - 1
            If mAvailableCases(i).ID = newCode Then
                Me.GeometryCase = mAvailableCases(i)
                Return
            End If
        Next
        Throw New Exception($"Code ""{newCode}"" not in List")
    End Sub

    Public Sub New()
        For Each objType As Type In GetType(HITGeometryCase).Assembly.GetTypes
            ' Matches the interface by its simple name only. Types without the attribute, or with
            ' Indicate False, are skipped.
            If objType.GetInterface("IGeometryCase") IsNot Nothing Then
                Dim itemAttributes = objType.GetCustomAttributes(GetType(HitGeometryCaseAttribute), False)
                If itemAttributes.Length > 0 Then
                    Dim geometrycaseAtt As HitGeometryCaseAttribute = itemAttributes(0)
                    If geometrycaseAtt.Indicate Then
                        ' Called without arguments, so each marked type needs a public
                        ' parameterless constructor.
                        Dim geomCase As IGeometryCase = Activator.CreateInstance(objType)
                        If mAvailableCases.Count = 0 Then
                            mAvailableCases.Add(geomCase)
                        Else
                            ' Insertion sort by Range: the new case goes before the first listed
                            ' case whose Range is greater or equal, so among equal Ranges the type
                            ' found later comes first. Example: listed ranges [1, 3] and a new 2
                            ' give an insert at index 1, making [1, 2, 3]. A new 5 matches nothing
                            ' and is appended below.
                            For i = 0 To mAvailableCases.Count - 1
                                ' Every listed case was added only after its attribute was found,
                                ' so att is never Nothing here.
                                itemAttributes = mAvailableCases(i).GetType.GetCustomAttributes(False)
                                Dim att As HitGeometryCaseAttribute = Nothing
                                For j As Integer = 0 To itemAttributes.Length - 1
                                    If (TypeOf itemAttributes(j) Is HitGeometryCaseAttribute) Then
                                        att = itemAttributes(j)
                                        Exit For
                                    End If
                                Next
                                If geometrycaseAtt.Range <= att.Range Then
                                    mAvailableCases.Insert(i, geomCase)
                                    Exit For
                                End If
                            Next

                            ' True only when no insertion happened, that is when the new Range
                            ' exceeds every listed Range.
                            If Not mAvailableCases.Contains(geomCase) Then
                                mAvailableCases.Add(geomCase)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sends EventArgs.Empty, so handlers read the new value from GeometryCase.
    ''' </summary>
    Protected Sub OnGeometryCaseChanged()
        RaiseEvent GeometryCaseChanged(Me, EventArgs.Empty)
    End Sub

End Class
