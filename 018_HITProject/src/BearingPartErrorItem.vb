''' <summary>
''' 为支座（桥测力装置）测量、设计、避开、连接件计算等提供误差基本项的定义
''' </summary>
Public Class BearingPartErrorItem

#Region "私有字段"
   ''' <summary>
   ''' Each flag marks one exceeded limit and gates the getter of its matching value field below.
   ''' Each side has three flags, and one length flag covers both sides.
   ''' </summary>
   Private m_isLengthError As Boolean = False
   Private m_isHeightLeftError As Boolean = False
   Private m_isHeightRightError As Boolean = False
   Private m_isLeftError As Boolean = False
   Private m_isRightError As Boolean = False
   Private m_isAdvLeftError As Boolean = False
   Private m_isAdvRightError As Boolean = False

   ''' <summary>
   ''' No member of this class writes these values. They are exposed only through getters that
   ''' require the matching flag to be True.
   ''' </summary>
   Private m_lengthErrorMin As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_heightLeftErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_heightRightErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_leftErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_rightErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_advLeftErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()
   Private m_advRightErrorMax As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create()

#End Region

#Region "属性"

   Public Property IsLengthError() As Boolean
       Get
           Return m_isLengthError
       End Get
       Set(ByVal value As Boolean)
           m_isLengthError = value
       End Set
   End Property

   Public Property IsHeightLeftError() As Boolean
       Get
           Return m_isHeightLeftError
       End Get
       Set(ByVal value As Boolean)
           m_isHeightLeftError = value
       End Set
   End Property

   Public Property IsHeightRightError() As Boolean
       Get
           Return m_isHeightRightError
       End Get
       Set(ByVal value As Boolean)
           m_isHeightRightError = value
       End Set
   End Property

   Public Property IsLeftError() As Boolean
       Get
           Return m_isLeftError
       End Get
       Set(ByVal value As Boolean)
           m_isLeftError = value
       End Set
   End Property

   Public Property IsRightError() As Boolean
       Get
           Return m_isRightError
       End Get
       Set(ByVal value As Boolean)
           m_isRightError = value
       End Set
   End Property

   Public Property IsAdvLeftError() As Boolean
       Get
           Return m_isAdvLeftError
       End Get
       Set(ByVal value As Boolean)
           m_isAdvLeftError = value
       End Set
   End Property

   Public Property IsAdvRightError() As Boolean
       Get
           Return m_isAdvRightError
       End Get
       Set(ByVal value As Boolean)
           m_isAdvRightError = value
       End Set
   End Property

   ''' <summary>
   ''' True only when no side flag and no length flag is set. For example, IsHeightRightError alone
   ''' makes IsRightOk, and so IsOk, False.
   ''' </summary>
   Public ReadOnly Property IsOk() As Boolean
       Get
           Return Me.IsLeftOk AndAlso Me.IsRightOk AndAlso Not Me.IsLengthError
       End Get
   End Property


   ''' <summary>
   ''' False as soon as any of the three left flags is set. GetResonsibleLeftMax requires this to be
   ''' False.
   ''' </summary>
   Public ReadOnly Property IsLeftOk() As Boolean
       Get
           Return Not Me.IsHeightLeftError AndAlso Not Me.IsLeftError AndAlso Not Me.IsAdvLeftError
       End Get
   End Property


   Public ReadOnly Property IsRightOk() As Boolean
       Get
           Return Not Me.IsHeightRightError AndAlso Not Me.IsRightError AndAlso Not Me.IsAdvRightError
       End Get
   End Property

   ''' <summary>
   ''' Throws InvalidOperationException unless IsLengthError is True, so check the flag before
   ''' reading. The six getters below follow the same rule with their own flags.
   ''' </summary>
   Public ReadOnly Property LengthErrorMin() As SellaVia.Measurement.Linear
       Get
           If Me.IsLengthError Then
               Return Me.m_lengthErrorMin
           End If

           Throw New InvalidOperationException
       End Get
   End Property

   Public ReadOnly Property HeightLeftErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsHeightLeftError Then
               Return Me.m_heightLeftErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property

   Public ReadOnly Property HeightRightErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsHeightRightError Then
               Return Me.m_heightRightErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property


   Public ReadOnly Property LeftErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsLeftError Then
               Return Me.m_leftErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property

   Public ReadOnly Property RightErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsRightError Then
               Return Me.m_rightErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property

   Public ReadOnly Property AdvLeftErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsAdvLeftError Then
               Return Me.m_advLeftErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property

   Public ReadOnly Property AdvRightErrorMax() As SellaVia.Measurement.Linear
       Get
           If Me.IsAdvRightError Then
               Return Me.m_advRightErrorMax
           End If

           Throw New InvalidOperationException
       End Get
   End Property

#End Region

#Region "函数"

   ''' <summary>
   ''' 获取左侧超限要素的最小值
   ''' </summary>
   Public Function GetResonsibleLeftMax() As SellaVia.Measurement.Linear
       ' With no left flag set, nothing would lower the result below positive infinity, so the
       ' call is refused.
       If Me.IsLeftOk Then
           Throw New InvalidOperationException
       End If

       ' Starting at positive infinity lets the first flagged value win the first Math.Min.
       Dim result As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create(Double.PositiveInfinity)

       ' Each getter here is reached only when its flag is True, so none of them throws. For
       ' example, LeftErrorMax with ValueSI 0.005, AdvLeftErrorMax with 0.003 and no height flag
       ' give 0.003.
       If Me.IsLeftError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.LeftErrorMax.ValueSI)
       End If

       If Me.IsAdvLeftError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.AdvLeftErrorMax.ValueSI)
       End If

       If Me.IsHeightLeftError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.HeightLeftErrorMax.ValueSI)
       End If

       Return result
   End Function

   ''' <summary>
   ''' 获取右侧超限要素的最小值
   ''' </summary>
   Public Function GetResonsibleRightMax() As SellaVia.Measurement.Linear
       ' Mirrors the left-side rule: throws when no right flag is set, since the result would stay
       ' at positive infinity.
       If Me.IsRightOk Then
           Throw New InvalidOperationException
       End If

       Dim result As SellaVia.Measurement.Linear = SellaVia.Measurement.Linear.Create(Double.PositiveInfinity)

       If Me.IsRightError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.RightErrorMax.ValueSI)
       End If

       If Me.IsAdvRightError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.AdvRightErrorMax.ValueSI)
       End If

       If Me.IsHeightRightError Then
           result.ValueSI = Math.Min(result.ValueSI, Me.HeightRightErrorMax.ValueSI)
       End If

       ' Holds the smallest ValueSI among the flagged right-side values.
       Return result
   End Function

#End Region

End Class
