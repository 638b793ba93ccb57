' Finds the selection command types once and creates those that match a design code and geometry
' case. The shared constructor scans this assembly for types that implement an interface named
' IHitSelectionCommand and carry a HitSelectionAttribute, keeping them sorted by the attribute's
' Range. FillList then tests each type's GeometryCases and DesignCodes patterns and creates the
' matching types in that Range order, passing the service provider to each constructor.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports System.Linq
Imports HIT.Contract.Sc
Imports FentaVan.Extensions

''' <summary>
''' HITSelectionCommandsFactory is a simple factory, to get all available
''' <see cref="IHITSelectionCommand">HIT Selection Commands</see> based on given information,
''' like <strong>Group Case</strong>, <strong>Design Code</strong> etc.
''' </summary>
''' <remarks>If you want you can use this class if do you have an custome IService, but you must
''' provide a execute environment for work, that means you must know your every action will
''' execute based on what.</remarks>
Friend Class HITSelectionCommandsFactory
    ''' <summary>
    ''' Runs once before the class is first used. Types without the attribute are skipped, so
    ''' FillList can only return attributed commands.
    ''' </summary>
    Shared Sub New()
        mAvailableCases = New List(Of Type)
        For Each item In GetType(HITSelectionCommandsFactory).Assembly.GetTypes
            ' The interface is looked up by name only.
            If item.GetInterface("IHitSelectionCommand") IsNot Nothing Then
                Dim obs As Object() = item.GetCustomAttributes(GetType(HitSelectionAttribute), False)

                If obs.Length > 0 Then
                    Dim att As HitSelectionAttribute = obs(0)
                    If mAvailableCases.Count = 0 Then
                        mAvailableCases.Add(item)
                    Else
                        ' Insertion sort by ascending Range: a type goes before the first stored
                        ' type with a larger Range, so equal ranges keep discovery order. For
                        ' example, ranges 5, 2, 5 found in that order end up as 2, 5, 5 (the first
                        ' 5, then the second).
                        For i = 0 To mAvailableCases.Count - 1
                            obs = mAvailableCases(i).GetCustomAttributes(GetType(HitSelectionAttribute), False)
                            Dim mAtt As HitSelectionAttribute = obs(0)
                            If att.Range < mAtt.Range Then
                                mAvailableCases.Insert(i, item)
                                Exit For
                            End If
                        Next
                        ' A type not inserted by the loop has a Range no smaller than any stored
                        ' one, so it goes last.
                        If mAvailableCases.Contains(item) = False Then
                            mAvailableCases.Add(item)
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    Private Shared mAvailableCases As List(Of Type)

    ''' <summary>
    ''' Returns Nothing when either string is empty; otherwise it returns a list that may be empty.
    ''' </summary>
    Public Shared Function FillList(ByVal designCode As String, _
                                    ByVal geometryCase As String, _
                                    ByVal serviceContainer As IServiceProvider) As CloneList(Of IHitSelectionCommand)
        Dim hitSelectCmds As New CloneList(Of IHitSelectionCommand)

        If geometryCase.Length = 0 Or designCode.Length = 0 Then
            Return Nothing
        Else
            Dim ghitcmd As Boolean
            Dim ghitdesignCode As Boolean
            For i = 0 To mAvailableCases.Count - 1
                Dim obs As Object() = mAvailableCases(i).GetCustomAttributes(GetType(HitSelectionAttribute), False)
                Dim att As HitSelectionAttribute = CType(obs(0), HitSelectionAttribute)
                ghitcmd = False

                ' GeometryCases takes three forms. Exactly "All" matches everything, and a comma
                ' list without "All" or "\-" matches only the listed names. Otherwise it is an
                ' exclusion list split on "\-", where the case matches unless it equals one of the
                ' parts; for example, "All\-Case2" admits every case except Case2.
                If att.GeometryCases.Trim.Equals("All") Then
                    ghitcmd = True
                ElseIf att.GeometryCases.IndexOf("All") < 0 And att.GeometryCases.IndexOf("\-") < 0 Then
                    Dim ss As String() = att.GeometryCases.Split(",")
                    For j As Integer = 0 To ss.GetUpperBound(0)
                        If geometryCase.Equals(ss(j).Trim) Then
                            ghitcmd = True
                            Exit For
                        End If
                    Next
                Else
                    ghitcmd = True
                    Dim ss As String() = att.GeometryCases.Replace("\-", "^").Split("^")
                    For j As Integer = 0 To ss.GetUpperBound(0)
                        If geometryCase.Equals(ss(j).Trim) Then
                            ghitcmd = False
                            Exit For
                        End If
                    Next
                End If

                ghitdesignCode = False
                ' DesignCodes uses the same three forms as GeometryCases.
                If att.DesignCodes.Trim.Equals("All") Then
                    ghitdesignCode = True
                ElseIf att.DesignCodes.IndexOf("All") < 0 And att.DesignCodes.IndexOf("\-") < 0 Then
                    Dim ss As String() = att.DesignCodes.Split(",")
                    For j As Integer = 0 To ss.GetUpperBound(0)
                        If designCode.Equals(ss(j).Trim) Then
                            ghitdesignCode = True
                            Exit For
                        End If
                    Next
                Else
                    ghitdesignCode = True
                    Dim ss As String() = att.DesignCodes.Replace("\-", "^").Split("^")
                    For j As Integer = 0 To ss.GetUpperBound(0)
                        If designCode.Equals(ss(j).Trim) Then
                            ghitdesignCode = False
                            Exit For
                        End If
                    Next
                End If

                If ghitcmd And ghitdesignCode Then
                    ' Both tests must pass. Activator calls each matching type's constructor with
                    ' the service provider as its only argument, so such a constructor must exist.
                    hitSelectCmds.Add(Activator.CreateInstance(mAvailableCases(i), serviceContainer))
                End If
            Next

            Return hitSelectCmds
        End If
    End Function

End Class
