''' <summary>
''' 根据桥梁设计规范，采用反射的方法，生成可能用到的轴承构件的列表。
''' </summary>
Public Class HitBearingFactory
    ''' <summary>
    ''' 存储Bearing定义的几何参数、误差参数和设计参数清单。
    ''' </summary>
    Private Shared mAvailableCases As New List(Of IBearingData)
    ''' <summary>
    ''' 通过反射构造所有定义的轴承几何及误差参数。
    ''' </summary>
    Shared Sub New()
        ' Runs once before the class is first used. It scans only this assembly, matches
        ' interfaces by simple name, and creates one instance of each attributed type through its
        ' parameterless constructor.
        Dim types() As Type = GetType(HitBearingFactory).Assembly.GetTypes
        For Each itype As Type In types
            If itype.GetInterface(GetType(IBearingData).Name) IsNot Nothing Then  '检查该类型是否实现了IBearingData接口
                Dim attArray() As Object = itype.GetCustomAttributes(GetType(HitBearingAttribute), False)   '检查该类型是否定义了HitBearingAttribute， 
                If attArray.Length > 0 Then
                    Dim att As HitBearingAttribute = attArray(0)
                    Dim ABearingdata As IBearingData = Activator.CreateInstance(itype)
                    If mAvailableCases.Count = 0 Then
                        mAvailableCases.Add(ABearingdata)
                    Else
                        ' Insertion sort by Range: the new item goes before the first item with a
                        ' larger Range. With Ranges 1 and 3 present, a new 2 lands at index 1, and
                        ' a new 3 goes after the existing 3.
                        For i As Integer = 0 To mAvailableCases.Count - 1
                            attArray = mAvailableCases(i).GetType.GetCustomAttributes(GetType(HitBearingAttribute), False)
                            '根据约定，在新建这个类的时候，定义的特性的,不会检查
                            Dim atti As HitBearingAttribute = attArray(0)
                            If att.Range < atti.Range Then
                                mAvailableCases.Insert(i, ABearingdata)
                                Exit For
                            End If
                        Next
                        '如果到达数组末尾 仍没有 小于 当前值，则加入到数组末尾
                        If Not mAvailableCases.Contains(ABearingdata) Then
                            mAvailableCases.Add(ABearingdata)
                        End If
                    End If
                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' 根据支座几何工具和设计规范，过滤满足的要素,返回对应支座的主要几何、误差和设计参数清单，用于显示及计算。
    ''' </summary>
    Public Shared Function FillList(ByVal designCode As String, ByVal geometryCase As String) As CloneList(Of IBearingData)
        Dim gd As New CloneList(Of IBearingData)
        ' Returns Nothing, not an empty list, when either string is empty. Because Or evaluates
        ' both sides, a Nothing argument raises NullReferenceException.
        If geometryCase.Length = 0 Or designCode.Length = 0 Then Return Nothing
        For j As Integer = 0 To mAvailableCases.Count - 1 '遍历所有可能的Bearing的组成部分
            Dim attArray() As Object = mAvailableCases(j).GetType.GetCustomAttributes(GetType(HitBearingAttribute), False)
            ' Index 0 is present because the constructor adds only types carrying the attribute.
            Dim attri As HitBearingAttribute = attArray(0)

            Dim GeometryCasesValid As Boolean = False '几何工况有效性检查
            If attri.GeometryCases.Trim.Equals("All") Then
                GeometryCasesValid = True

            ElseIf (attri.GeometryCases.IndexOf("All") < 0 And attri.GeometryCases.IndexOf("\-") < 0) Then
                Dim geometryCaseArray() As String = attri.GeometryCases.Split(",")
                For k As Integer = 0 To geometryCaseArray.GetUpperBound(0)
                    If geometryCase.Equals(geometryCaseArray(k).Trim) Then
                        GeometryCasesValid = True
                        Exit For
                    End If
                Next

            Else
                GeometryCasesValid = True
                ' Exclusion form: "All\-B2" splits into "All" and "B2". Geometry case "B2" matches
                ' a piece and is rejected, while "B1" passes.
                Dim geometryCaseArray() As String = attri.GeometryCases.Replace("\-", "^").Split("^")
                For k As Integer = 0 To geometryCaseArray.GetUpperBound(0)
                    If geometryCase.Equals(geometryCaseArray(k).Trim) Then
                        GeometryCasesValid = False
                        Exit For
                    End If
                Next
            End If

            ' Design codes go through the same three-way test as geometry cases.
            Dim DesignCodesValid As Boolean = False '设计工况有效性检查
            If attri.DesignCodes.Trim.Equals("All") Then
                DesignCodesValid = True

            ElseIf (attri.DesignCodes.IndexOf("All") < 0 And attri.DesignCodes.IndexOf("\-") < 0) Then
                Dim designCodeArray() As String = attri.DesignCodes.Split(",")
                For k As Integer = 0 To designCodeArray.GetUpperBound(0)
                    If designCode.Equals(designCodeArray(k).Trim) Then
                        DesignCodesValid = True
                        Exit For
                    End If
                Next

            Else
                DesignCodesValid = True
                Dim designCodeArray() As String = attri.DesignCodes.Replace("\-", "^").Split("^")
                For k As Integer = 0 To designCodeArray.GetUpperBound(0)
                    If designCode.Equals(designCodeArray(k).Trim) Then
                        DesignCodesValid = False
                        Exit For
                    End If
                Next
            End If

            ' Both tests must pass. Iterating mAvailableCases keeps Range order, and the list
            ' holds the same shared instances, so every caller receives identical objects.
            If GeometryCasesValid And DesignCodesValid Then  '如果几何工况和设计规范都满足，则将其增加到清单中
                gd.Add(mAvailableCases(j))
            End If
        Next

        Return gd

    End Function


End Class
