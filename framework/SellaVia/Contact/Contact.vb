Imports System.Drawing
Imports System.IO
Imports System.Xml.Linq

Namespace Contact

    ''' <summary>The company's contact in one country: the address printed on the pages, and the flag shown for it.</summary>
    Public Interface IContactData
        ReadOnly Property CountryID As String
        ReadOnly Property Address As String
        ReadOnly Property Flag As Image
    End Interface

    ''' <summary>The contacts by country, read from the file Data\Contacts.xml next to the program.</summary>
    Public Class DalnonoContact

        Private Shared ReadOnly s_countryContacts As New Lazy(Of DalnonoContact)(Function() New DalnonoContact(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Contacts.xml")))

        Private Sub New(file As String)
            Countries = New List(Of IContactData)
            If Not IO.File.Exists(file) Then Return
            For Each entry In XDocument.Load(file).Root.Elements("Contact")
                Countries.Add(New ContactData(CStr(entry.Attribute("CountryID")), entry.Value.Trim()))
            Next
        End Sub

        Public Shared ReadOnly Property CountryContacts As DalnonoContact
            Get
                Return s_countryContacts.Value
            End Get
        End Property

        Public ReadOnly Property Countries As List(Of IContactData)

        Private Class ContactData
            Implements IContactData

            Public Sub New(countryID As String, address As String)
                Me.CountryID = countryID
                Me.Address = address
                ' A country without a drawn flag gets a blank one, so image lists keep their order.
                Flag = If(Globalization.Flags.Draw(countryID, 16, 11), New Bitmap(16, 11))
            End Sub

            Public ReadOnly Property CountryID As String Implements IContactData.CountryID
            Public ReadOnly Property Address As String Implements IContactData.Address
            Public ReadOnly Property Flag As Image Implements IContactData.Flag
        End Class

    End Class

End Namespace
