' Builds the plug-in list from a configuration section: each child element names an assembly file
' under the application folder and a class name. Each matching class that implements IPlugIn
' becomes a PlugInProxy with a sequential id, a display name taken from PlugInNameAttribute when
' present, and an embedded icon if one is found. A proxy creates its plug-in either at load time
' or on the first read of PlugIn.
Imports System.Configuration
Imports System.Xml
Imports SellaVia.Common
Imports SellaVia.XML
Imports System.IO
Imports System.Reflection

Public Class PlugInConfigHandler
	Implements IConfigurationSectionHandler

	''' <summary>
	''' Shared by every LoadPlugIn call on this handler, so ids keep rising across the section: the
	''' first matching class gets "1", the next "2".
	''' </summary>
	Private ID As Int32 = 0

	Public Function Create(ByVal parent As Object, ByVal configContext As Object, ByVal section As System.Xml.XmlNode) As Object Implements IConfigurationSectionHandler.Create
		Dim PlugInList As New List(Of PlugInProxy)()
		For Each refNode As XmlNode In section.ChildNodes
			LoadPlugIn(refNode, PlugInList)

		Next
		Return PlugInList
	End Function

	Private Sub LoadPlugIn(ByVal refNode As System.Xml.XmlNode, ByVal PlugInList As List(Of PlugInProxy))
		Dim typeName As String = String.Empty
		Dim assemblyName As String
		Try
			If refNode.Name.Contains("#comment") Then Return
			typeName = GetAttributes(Of String)(refNode, "type", "")
			assemblyName = GetAttributes(Of String)(refNode, "assembly", "")
			Dim AutoInstance As Boolean = GetAttributes(Of Boolean)(refNode, "AutoInstance", False)

			assemblyName = assemblyName.Trim()
			' Ensures a leading backslash before appending to the startup path: "Plugins\A.dll"
			' becomes "\Plugins\A.dll", while "\A.dll" (IndexOf 0) is left as is.
			If assemblyName.IndexOf("\"c) <> 0 Then
				assemblyName = "\" & assemblyName
			End If

			Dim assemblyfile As String = Application.StartupPath() & assemblyName
			' A missing file is skipped without any trace entry.
			If Not File.Exists(assemblyfile) Then Return

			Dim pluginAssembly As Assembly = Assembly.LoadFrom(assemblyfile)
			For Each t As Type In pluginAssembly.GetTypes()
				If t.IsClass Then
					If Not t.GetInterface(GetType(IPlugIn).Name) Is Nothing Then
						' Only the simple type name is compared, so a class with that name in any
						' namespace of the assembly matches.
						If t.Name = typeName Then
							Dim attributes() As Object = t.GetCustomAttributes(GetType(PlugInNameAttribute), False)
							Dim Name As String = t.Name
							If attributes.Length > 0 Then
								Name = (DirectCast(attributes(0), PlugInNameAttribute)).Name
							End If
							ID += 1
							Dim resname As String = GetResName(pluginAssembly, String.Format("{0}.ico", typeName))
							If resname.Length > 0 Then
								Dim img As Image = Image.FromStream(pluginAssembly.GetManifestResourceStream(resname))
								PlugInList.Add(New PlugInProxy(ID.ToString(), Name, t, AutoInstance, img))
							Else
								PlugInList.Add(New PlugInProxy(ID.ToString(), Name, t, AutoInstance, Nothing))
							End If
						End If
					End If
				End If
			Next
		Catch ex As Exception
			' A failure in one entry is traced with its configured type name and swallowed, so the
			' remaining nodes still load.
			Try
				Trace.WriteLine(String.Format("{0}: {1}", typeName, ex.Source + ": " + ex.Message), "LoadPlugIn")
			Catch
			End Try
		End Try
	End Sub

	Private Function GetResName(ByVal asmbl As Assembly, ByVal SearchIconResString As String) As String
		Dim resArr As String() = asmbl.GetManifestResourceNames()
		For i As Int32 = 0 To resArr.Length - 1
			' Substring match where the first hit wins, so a search for "Foo.ico" also matches
			' "MyFoo.ico".
			If resArr(i).IndexOf(SearchIconResString) >= 0 Then
				Return resArr(i)
			End If
		Next
		Return String.Empty
	End Function
End Class

Public Class PlugInProxy
	Private _id As String
	Private _name As String
	Private _plugIn As IPlugIn = Nothing
	Private _PlugInType As Type
	Private _Image As Image

	Friend Sub New(ByVal id As String, ByVal name As String, ByVal plugInType As Type, ByVal autoInstance As Boolean, ByVal image As Image)
		_id = id
		_name = name
		_PlugInType = plugInType
		_Image = image
		' With AutoInstance the plug-in is built now; otherwise creation waits for the first
		' PlugIn read.
		If autoInstance Then CreateInstance()
	End Sub
	Public ReadOnly Property PlugIn() As IPlugIn
		Get
			' Lazy creation, after which every read returns the same instance.
			If _plugIn Is Nothing Then CreateInstance()
			Return _plugIn
		End Get
	End Property
	Public ReadOnly Property Id() As String
		Get
			Return _id
		End Get
	End Property
	Public ReadOnly Property Name() As String
		Get
			Return _name
		End Get
	End Property
	Public ReadOnly Property Image() As Image
		Get
			Return _Image
		End Get
	End Property

	Private Sub CreateInstance()
		' Needs a parameterless constructor, and any failure surfaces to whoever triggered
		' creation.
		_plugIn = CType(Activator.CreateInstance(_PlugInType), IPlugIn)
	End Sub
End Class
