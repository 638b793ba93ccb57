' Abstract base that holds the current checksum string for a database and a fixed table of
' reference checksums keyed by design code, and notifies subscribers when the checksum changes.
' Assigning DataBase compares the new value with the current one through a lazily created
' comparer. Only when they differ does it store the value and call CalculateCheckSum. A checksum
' is reported through SetCheckSum, which stores it and raises CheckSumChanged. The event keeps its
' own delegate list so subclasses can override how handlers are added.
Imports HIT.Contract

''' <summary>Used to provide a checksum value for a dataBase context</summary>
Partial Public MustInherit Class AChecksumProviderBase
    Implements ICheckSumProvider
    Private m_checkSumChanged As EventHandler
    ''' <summary>
    ''' Filled once in the constructor and only read afterwards, through CheckSums.
    ''' </summary>
    Private m_checkSumDictionary As Dictionary(Of String, String) = Nothing
    Private m_equalityComparer As IEqualityComparer(Of IHitDataBase) = Nothing
    ''' <summary>
    ''' Stays empty until SetCheckSum is called.
    ''' </summary>
    Protected m_checkSum As String = String.Empty
    Private m_database As IHitDataBase = Nothing


    Public Sub New()
        m_checkSumDictionary = New Dictionary(Of String, String)()
        ' The dictionary must exist before this call. A second call would throw, because
        ' Dictionary.Add rejects duplicate keys.
        fillCheckSums()
    End Sub

    Public Custom Event CheckSumChanged As EventHandler Implements ICheckSumProvider.CheckSumChanged
        AddHandler(ByVal value As EventHandler)
            AddCheckSumChangedHandler(value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            ' Removing a handler that was never added leaves the list unchanged. Removing the last
            ' one leaves Nothing, which fireEventHandler skips.
            m_checkSumChanged = DirectCast([Delegate].Remove(m_checkSumChanged, value), EventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' The sender and e passed to RaiseEvent are ignored, so handlers always receive Me and
            ' EventArgs.Empty.
            fireEventHandler(m_checkSumChanged)
        End RaiseEvent
    End Event

    Public ReadOnly Property CheckSum As String Implements ICheckSumProvider.CheckSum
        <DebuggerStepThrough>
        Get
            Return m_checkSum
        End Get
    End Property

    Public ReadOnly Property CheckSums(designCode As String) As String Implements ICheckSumProvider.CheckSums
        Get
            Dim result As String = String.Empty
            ' For an unknown design code, TryGetValue resets result to Nothing, so the property
            ' returns Nothing rather than an empty string.
            m_checkSumDictionary.TryGetValue(designCode, result)
            Return result
        End Get
    End Property


    Public Property DataBase As IHitDataBase Implements ICheckSumProvider.DataBase
        <DebuggerStepThrough>
        Get
            Return m_database
        End Get
        Set(value As IHitDataBase)
            ' If the comparer reports the same database, the checksum is not recalculated and no
            ' event fires.
            If Not GetDbComparer().Equals(value, DataBase) Then
                m_database = value
                CalculateCheckSum(value)
            End If
        End Set
    End Property

    Private Sub fillCheckSums()
        m_checkSumDictionary.Add("ETA HIT2", "5e6558715d51ad708e11bb687707730f")
        m_checkSumDictionary.Add("DIN 1045-1 HIT2", "5b555cb26f1b28408292dc0aff7cae7d")
        m_checkSumDictionary.Add("US HIT2", "c0e3acb7130c89145372506384d55ef1")
        m_checkSumDictionary.Add("NL HIT2", "321ade264880e61bafdb7189bcc226d4")
        m_checkSumDictionary.Add("PL HIT2", "c890e1bc814da2604262fdf193a41db8")
        m_checkSumDictionary.Add("EC2 CZ HIT2", "f48daa6783ae2964bb5e7763ba8fa480")
        m_checkSumDictionary.Add("A HIT2", "521b1855fe7d66cec792ce3841a1d7d6")
        m_checkSumDictionary.Add("SIA 262 HIT2", "f7078d6c51048c119e26f64858ab2a0f")
        m_checkSumDictionary.Add("BS HIT2", "4965728e4d383ec6d8d2ade2c6b96976")
        m_checkSumDictionary.Add("SWE EC2 HIT2", "8f3d47a842b58a11d26ca324845d52d9")
        m_checkSumDictionary.Add("BEL HIT2", "9e68f7424889dd8e6412373804b482f2")
    End Sub

    Protected Overridable Sub AddCheckSumChangedHandler(ByVal handler As EventHandler)
        m_checkSumChanged = DirectCast([Delegate].Combine(m_checkSumChanged, handler), EventHandler)
    End Sub

    Protected Sub fireChecksumChanged()
        RaiseEvent CheckSumChanged(Me, EventArgs.Empty)
    End Sub

    Protected Sub fireEventHandler(ByVal handler As EventHandler)
        If (handler IsNot Nothing) Then
            handler.Invoke(Me, EventArgs.Empty)
        End If
    End Sub


    ''' <param name="checksum">The new calculated and definitive checksum</param>
    Protected Sub SetCheckSum(ByVal checksum As String)
        m_checkSum = checksum
        ' Fires on every call, even when the new checksum equals the previous one.
        fireChecksumChanged()
    End Sub

    Protected Overridable Function GetDbComparer() As IEqualityComparer(Of IHitDataBase)

        ' Created on first use and then reused for all later comparisons.
        If m_equalityComparer Is Nothing Then
            m_equalityComparer = New CheckSumDbEqualityComparer
        End If
        Return m_equalityComparer

    End Function

End Class
