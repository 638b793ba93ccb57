' Starts the calculation service, but first looks for bearing parts that sit at zero distance from
' the part before them. If the user agrees, each such part is merged into its predecessor. Execute
' always runs this check first and then calls Start whether the user answered Yes or No. Both
' services are resolved once in the constructor; the calculation is skipped if it could not be
' resolved.
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

Public Class CalculationCommand
    Implements ICommand


    Private m_Calculation As ICalculation
    Private m_ViewController As IViewController

    Public Sub New()
        ' Either cast yields Nothing if the service is not registered; only the calculation is
        ' checked for Nothing later.
        m_Calculation = DirectCast(ApplicationServices.GetInstance.GetService(GetType(ICalculation)), ICalculation)
        m_ViewController = DirectCast(ApplicationServices.GetInstance.GetService(GetType(IViewController)), IViewController)
    End Sub

#Region "ICommand"
    Public Event CanExecuteChanged As System.EventHandler Implements ICommand.CanExecuteChanged

    Private Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Private Sub Execute(parameter As Object) Implements ICommand.Execute
        'Check if two or more Bearing is too clost or even coincide.
        CheckBearingDistanceNull()

        If m_Calculation IsNot Nothing Then
            m_Calculation.Start()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Checks the X part list and, for HitBearingCase3 only, the Y part list. The geometry cases
    ''' Case1_1 and Case1_2 and point-type bearings are skipped.
    ''' </summary>
    Private Sub CheckBearingDistanceNull()

        Dim position As HitPosition = DirectCast(m_ViewController.Model, HitPosition)
        Dim casename As String = position.Geometry.GeometryCase
        If casename = "Case1_1" OrElse casename = "Case1_2" Then
            'erst recht keine Lagerbeschleunigungsmöglichkeit gegeben
        Else
            Dim bbase As HitBearingBase = DirectCast(position.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            If bbase IsNot Nothing Then
                If bbase.Piece = BearingPieceType.Point Then
                    Exit Sub
                End If
                Dim XBearingNull As Boolean = False
                Dim YBearingNull As Boolean = False
                'Zählt die Anzahl der am Anfang befindlichen Lager ohne Abstand
                Dim xlist As BearingPartList = bbase.XBearingParts
                ' Stays Nothing for bearing types other than HitBearingCase3, so the Y check and
                ' the Y merge never run for them.
                Dim ylist As BearingPartList = Nothing
                If TypeOf (bbase) Is HitBearingCase3 Then
                    ylist = (DirectCast(bbase, HitBearingCase3)).YBearingParts
                End If
                If xlist IsNot Nothing Then
                    ' The scan starts at index 1 because a part can only be merged into one before
                    ' it. A list with fewer than two parts never triggers a merge.
                    For index As Integer = 1 To xlist.Count - 1
                        ' Values below 0.001 mm are treated as zero, so tiny rounding leftovers
                        ' also count as coinciding.
                        If xlist(index).x0(Linear.mm) < 0.001 Then
                            XBearingNull = True
                            Exit For
                        End If
                    Next
                End If
                If ylist IsNot Nothing Then
                    For index As Integer = 1 To ylist.Count - 1
                        If ylist(index).x0(Linear.mm) < 0.001 Then
                            YBearingNull = True
                            Exit For
                        End If
                    Next
                End If
                If XBearingNull Or YBearingNull Then
                    If MessageBox.Show(My.Resources.ItSupportsANumberNextToEachOtherShouldThey, My.Resources.InputResources.InfoText,
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        ' The view is disabled while the lists are changed in place and is
                        ' refreshed after it is re-enabled.
                        m_ViewController.Enabled = False
                        If XBearingNull Then
                            Dim i As Integer = 1
                            ' i is not advanced after a merge, because the merged part now sits at
                            ' i-1 and the next part moves to i. A run of zero gaps therefore folds
                            ' into one part. Example: x0 values [0, 0, 200] with lengths [100,
                            ' 150, 100] become [(0, 250), (200, 100)]. The merged part takes the
                            ' predecessor's x0 and the sum of both lengths.
                            While i < xlist.Count
                                If xlist(i).x0(Linear.mm) < 0.001 Then
                                    xlist(i).l(Linear.mm) += xlist(i - 1).l(Linear.mm)
                                    xlist(i).x0(Linear.mm) += xlist(i - 1).x0(Linear.mm)
                                    xlist.RemoveAt(i - 1)
                                Else
                                    i += 1
                                End If
                            End While
                        End If

                        If YBearingNull Then
                            ' Same merge as for the X list, applied to the Y list.
                            Dim i As Integer = 1
                            While i < ylist.Count
                                If ylist(i).x0(Linear.mm) < 0.001 Then
                                    ylist(i).l(Linear.mm) += ylist(i - 1).l(Linear.mm)
                                    ylist(i).x0(Linear.mm) += ylist(i - 1).x0(Linear.mm)
                                    ylist.RemoveAt(i - 1)
                                Else
                                    i += 1
                                End If
                            End While
                        End If
                        m_ViewController.Enabled = True
                        m_ViewController.Refresh()
                    End If
                End If
            End If
        End If
    End Sub

    Public Function CanExecute() As Boolean
        Return CanExecute(Nothing)
    End Function

    Public Sub Execute()
        [Execute](Nothing)
    End Sub
End Class
