''' <summary>
''' Keeps one prototype instance of each ILoadData class in this assembly that carries a
''' HitLoadAttribute, sorted by the attribute's Range, and picks out those that apply to a design
''' code and a geometry case. The shared constructor builds the list once, on first use of the type.
''' FillList then filters the list by the attribute's GeometryCases and DesignCodes strings.
''' Returned lists hold the shared prototypes themselves, and Loads applies Clone to them before
''' use.
''' </summary>
Public Class HitLoadsFactory
    Private Shared mAvailableCases As New List(Of ILoadData)
    Shared Sub New()
        For Each aType In GetType(HitLoadsFactory).Assembly.GetTypes
            If aType.GetInterface(GetType(ILoadData).Name) Is Nothing Then Continue For
            ' Only attributes declared on the type itself count, so a subclass needs its own
            ' HitLoadAttribute. Each registered type also needs a public parameterless constructor
            ' for Activator.CreateInstance.
            If aType.GetCustomAttributes(GetType(HitLoadAttribute), False).Length > 0 Then
                Dim aAttr = CType(aType.GetCustomAttributes(GetType(HitLoadAttribute), False).First, HitLoadAttribute)
                Dim aLoadCase As ILoadData = CType(Activator.CreateInstance(aType), ILoadData)
                If mAvailableCases.Count = 0 Then
                    mAvailableCases.Add(aLoadCase)
                    Continue For
                End If
                ' Each case is inserted before the first entry with a larger Range, and the strict
                ' test keeps equal Ranges in discovery order. For example, with entries of Range 0
                ' and 3, a new Range 3 case finds no larger entry and is appended below.
                For i = 0 To mAvailableCases.Count - 1
                    Dim bAttr = CType(mAvailableCases.Item(i).GetType.GetCustomAttributes(GetType(HitLoadAttribute), False).First, HitLoadAttribute)
                    If aAttr.Range < bAttr.Range Then
                        mAvailableCases.Insert(i, aLoadCase)
                        Exit For
                    End If
                Next
                If mAvailableCases.Contains(aLoadCase) = False Then
                    mAvailableCases.Add(aLoadCase)
                End If
            End If
        Next
    End Sub
    Public Shared Function FillList(designCode As String, geometryCase As String) As CloneList(Of ILoadData)
        Dim aResult = New CloneList(Of ILoadData)

        ' An empty argument on either side yields Nothing rather than an empty list.
        If geometryCase.Length = 0 Or designCode.Length = 0 Then Return Nothing

        For Each aCase In mAvailableCases
            Dim b As HitLoadAttribute = CType(aCase.GetType.GetCustomAttributes(GetType(HitLoadAttribute), False).First, HitLoadAttribute)

            'Prüfen ob Geometriecase zutreffend ist.
            Dim bGeometryCaseCheck As Boolean = False
            ' GeometryCases takes one of three forms. It can be exactly "All", a comma list of
            ' accepted cases, or text containing "All" or "\-", which accepts every case except
            ' those between "\-" separators. For example, "All \- Case1" splits into "All" and
            ' "Case1", so only Case1 is rejected. Items are trimmed and compared case-sensitively.
            If b.GeometryCases.Trim.Equals("All") = True Then
                bGeometryCaseCheck = True
            Else ' Case 2, Case4

                'Prüfen ob Ausnahme
                If b.GeometryCases.IndexOf("All") < 0 And b.GeometryCases.IndexOf("\-") < 0 Then
                    'Prüfen ob enthalten
                    For Each strTestItem As String In b.GeometryCases.Split(",")
                        If geometryCase.Equals(strTestItem.Trim) = True Then
                            bGeometryCaseCheck = True
                            Exit For
                        End If
                    Next
                Else
                    bGeometryCaseCheck = True
                    'Prüfen ob Ausnahme
                    For Each strTestItem As String In b.GeometryCases.Replace("\-", "^").Split("^")
                        If geometryCase.Equals(strTestItem.Trim) = True Then
                            bGeometryCaseCheck = False
                            Exit For
                        End If
                    Next
                End If
            End If

            'Prüfen ob Designnorm zutreffend ist.
            Dim bDesignCodeCheck As Boolean = False
            ' Design codes use the same three forms as geometry cases.
            If b.DesignCodes.Trim.Equals("All") = True Then
                bDesignCodeCheck = True
            Else 'N to X oder N 1045 to X , 1045 to X
                'Prüfen ob Ausnahme
                If b.DesignCodes.IndexOf("All") < 0 And b.DesignCodes.IndexOf("\-") < 0 Then
                    'Prüfen ob enthalten
                    For Each strTestItem As String In b.DesignCodes.Split(",")
                        If designCode.Equals(strTestItem.Trim) = True Then
                            bDesignCodeCheck = True
                            Exit For
                        End If
                    Next
                Else
                    bDesignCodeCheck = True
                    'Prüfen ob Ausnahme
                    For Each strTestItem As String In b.DesignCodes.Replace("\-", "^").Split("^")
                        If designCode.Equals(strTestItem.Trim) = True Then
                            bDesignCodeCheck = False
                            Exit For
                        End If
                    Next
                End If
            End If

            If bGeometryCaseCheck And bDesignCodeCheck Then
                aResult.Add(aCase)
            End If
        Next
        Return aResult
    End Function
End Class
