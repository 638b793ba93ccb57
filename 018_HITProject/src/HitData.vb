' Single shared project document that saves files with the HIT extension, appends the Movex
' service's XML to its own, and detects unsaved edits by hashing that XML. Setting Changed to
' False stores an MD5 of the current XML. Reading Changed recomputes the hash and compares it, so
' edits that are later undone read as unchanged again.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports SellaVia.Data
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Services

''' <summary> Document 基本クラス </summary>
''' <remarks>HitData はシングルトン パターンを適用します。</remarks>
Public Class HitData
    Inherits StructureData
    Private Shared locData As HitData
    Private hash As String = String.Empty

    ''' <summary> 複数のスレッド処理の同期機能 </summary>
    Private Shared ReadOnly locMutex As New System.Threading.Mutex()

    ''' <summary> HitData インスタンスの取得 </summary>
    ''' <remarks>HitData オブジェクトのインスタンスを返します。</remarks>
    Public Shared Function GetInstance() As HitData
        locMutex.WaitOne()
        Try
            If locData Is Nothing Then
                locData = New HitData
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try
        Return locData
    End Function

    ''' <summary> デフォルト コンストラクタ </summary>
    Protected Sub New()
        MyBase.New(GetType(HitData).Assembly, "")
        MyBase.DefaultFileExtension = "HIT" ' set file extension
        MyBase.AppendXMLString = AddressOf MoveXMLString
    End Sub

    Protected Function MoveXMLString() As String
        Dim _movexService As IMovexService = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IMovexService)), IMovexService)
        ' When the service lookup yields Nothing, an empty string is appended instead.
        If Not _movexService Is Nothing Then
            Return _movexService.GetXML()
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary> データが変更されているなら, True を指定します。</summary>
    ''' <remarks>現在の XML のハッシュ値を記録済みのハッシュ値と比較します。</remarks>
    Public Overrides Property Changed As Boolean
        Get
            ' The base Changed flag is ignored when reading. Until Changed is first set to False,
            ' the stored hash is empty and never equals the 47-character MD5 text, so the document
            ' reads as changed.
            Return Not Me.hash.Equals(GetHashCodeFromXML())
        End Get
        Set(value As Boolean)
            ' Setting True only updates the base flag; the getter keeps answering from the hash.
            MyBase.Changed = value
            If value = False Then
                ' 初期化時のハッシュを記録する
                Me.hash = GetHashCodeFromXML()
            End If
        End Set
    End Property

    Private Function GetHashCodeFromXML() As String
        ' ハッシュ値計算のためのバイナリ ストリームを布設
        Dim ms As New MemoryStream()
        Dim formatter As New BinaryFormatter()

        ' 現在の XML をバイナリ ストリームへ転写
        formatter.Serialize(ms, MyBase.GetXML())

        ' バイナリ ストリームからバイナリ列を抽出
        Dim bytes As Byte() = ms.ToArray()

        ' MD5CryptoServiceProviderオブジェクト生成
        Dim csp As New MD5CryptoServiceProvider()

        ' ハッシュ値を求める
        Return System.BitConverter.ToString(csp.ComputeHash(bytes))
    End Function

End Class
