' Computes MD5 checksums for the background worker base. The table overload hashes a serialized
' snapshot of a whole table into a Base64 string, and the string overload hashes the text built
' from those table results into the hex digest that becomes the stored checksum.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.Text
Imports SellaVia.DataBase
Imports System.Xml

''' <summary>
''' implements a checksum provider for the MD5 method of the MS cyrpto collection
''' </summary>
''' <remarks></remarks>
Public Class MD5ChecksumProvider
    Inherits AChecksumBackgroundWorkerBase


#Region "methods"

    Protected Overloads Overrides Function GetChecksum(tableName As String, connection As DataBaseReader, worker As BackgroundWorker, args As DoWorkEventArgs) As String

        Dim command As String = $"SELECT * FROM {tableName}"

        Dim dataTable As DataTable = connection.readDataTable(command, "ChecksumTab")

        Dim ser = New DataContractSerializer(GetType(DataTable))
        Dim mms = New MemoryStream()
        XmlDictionaryWriter.CreateBinaryWriter(mms)
        ' Serializing the full DataTable means any change in row values or table schema changes
        ' the bytes and therefore the hash.
        ser.WriteObject(mms, dataTable)
        Dim dtBytes = mms.ToArray()

        Dim md5CsP As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

        ' MD5 yields 16 bytes, so Base64 gives a 24-character string ending in "==".
        Return Convert.ToBase64String(md5CsP.ComputeHash(dtBytes))
    End Function


    ''' <summary>
    ''' Gets the check sum of the string
    ''' </summary>
    ''' <param name="value">The value.</param>
    ''' <returns></returns>
    Protected Overrides Function GetChecksum(value As String) As String

        Dim MD5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

        Dim by As Byte() = MD5.ComputeHash(Encoding.UTF8.GetBytes(value))


        Dim Sb As StringBuilder = New StringBuilder()
        ' "x2" writes each byte as two lowercase hex digits, e.g. byte 10 becomes "0a", giving a
        ' 32-character result.
        For n As Integer = 0 To by.Length - 1
            Sb.Append(by(n).ToString("x2"))
        Next

        'return result
        Return Sb.ToString()
    End Function

#End Region

End Class
