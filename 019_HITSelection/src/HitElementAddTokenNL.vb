''' <summary>
''' Holds a section's moment Mk and shear force Vk together with allowable values for the positive
''' and the negative sign. The constructor computes the utilizations once, as |force × load factor /
''' allowable| rounded to four decimals. It picks the plus or minus allowable value by the sign of
''' the force. Later changes to the properties do not recompute utiliz_M or utiliz_V. Token carries
''' an attached IHitElementAddToken.
''' </summary>
<Serializable()>
Public Class HitElementAddTokenNL
Implements Contract.IHitElementAddTokenNL

Public Property allow_redMminus As Double Implements [Contract].IHitElementAddTokenNL.allow_redMminus

Public Property allow_redMplus As Double Implements [Contract].IHitElementAddTokenNL.allow_redMplus

Public Property allow_redVminus As Double Implements [Contract].IHitElementAddTokenNL.allow_redVminus

Public Property allow_redVplus As Double Implements [Contract].IHitElementAddTokenNL.allow_redVplus

Public Property Mk As Double Implements [Contract].IHitElementAddTokenNL.Mk

Public Property Vk As Double Implements [Contract].IHitElementAddTokenNL.Vk
Public Property Token As Contract.IHitElementAddToken
    Get
        Return Me._Token
    End Get
    Set(value As Contract.IHitElementAddToken)
        Me._Token = value
    End Set
End Property

''' <summary>
''' Stays Nothing until a caller assigns Token, because the constructor never sets it.
''' </summary>
Dim _Token As Contract.IHitElementAddToken = Nothing
Sub New(ByVal allow_redMplus As Double, ByVal allow_redVplus As Double,
        ByVal allow_redMminus As Double, ByVal allow_redVminus As Double,
        ByVal mk As Double, ByVal vk As Double, ByVal loadFactor As Double)

    ' All four allowable values and both forces must be stored before SetUtiliz_M and SetUtiliz_V
    ' run, because those methods read the backing fields.
    Me._allow_redMplus = allow_redMplus
    Me._allow_redVplus = allow_redVplus
    Me._allow_redMminus = allow_redMminus
    Me.allow_redVminus = allow_redVminus
    Me._Vk = vk
    Me._Mk = mk

    Me.SetUtiliz_M(loadFactor)
    Me.SetUtiliz_V(loadFactor)
End Sub

Public Property utiliz_M As Double Implements [Contract].IHitElementAddTokenNL.utiliz_M

Public Property utiliz_V As Double Implements [Contract].IHitElementAddTokenNL.utiliz_V
''' <summary>
''' Set the bending utilization
''' </summary>
''' <param name="_LoadFactor">Load factor to bend order</param>
''' <remarks></remarks>
Private Sub SetUtiliz_M(ByVal _LoadFactor As Double)

    Me._utiliz_M = 0.0
    ' The sign of Mk picks the allowable value, e.g. Mk = -12, load factor 1.35, allow_redMminus =
    ' -20 gives |-16.2 / -20| = 0.81. A zero allowable value, or Mk = 0, leaves the utilization at
    ' 0.
    Select Case Me._Mk
        Case Is > 0.0
            If Me._allow_redMplus <> 0.0 Then
                Me._utiliz_M = Math.Round(Math.Abs(Me._Mk * _LoadFactor / Me._allow_redMplus), 4)
            End If
        Case Is < 0.0
            If Me._allow_redMminus <> 0.0 Then
                Me._utiliz_M = Math.Round(Math.Abs(Me._Mk * _LoadFactor / Me._allow_redMminus), 4)
            End If
        Case Else
            Me._utiliz_M = 0.0
    End Select
End Sub
''' <summary>
''' Set Utilization of shear force.
''' </summary>
''' <param name="_LoadFactor">Load factor to order</param>
''' <remarks></remarks>
Private Sub SetUtiliz_V(ByVal _LoadFactor As Double)
    Me._utiliz_V = 0.0
    ' Works like the bending case, e.g. Vk = 30, load factor 1.5, allow_redVplus = 90 gives |45 /
    ' 90| = 0.5. A zero allowable value or Vk = 0 gives 0.
    Select Case Me._Vk
        Case Is > 0.0
            If Me._allow_redVplus <> 0.0 Then
                Me._utiliz_V = Math.Round(Math.Abs(Me._Vk * _LoadFactor / Me._allow_redVplus), 4)
            End If
        Case Is < 0.0
            If Me._allow_redVminus <> 0.0 Then
                Me._utiliz_V = Math.Round(Math.Abs(Me._Vk * _LoadFactor / Me._allow_redVminus), 4)
            End If
        Case Else
            Me._utiliz_V = 0.0
    End Select
End Sub

End Class
