Imports System.IO
Imports System.Reflection
Imports System.Security
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Namespace Data

    ''' <summary>
    ''' The project document: the project header and a tree of components and positions, the selected
    ''' element, and the project file. The file is XML:
    ''' DOCUMENT / HEADER (Version, Project) / CALCULATION_LIST with one &lt;EXT_CALCULATION&gt; per position
    ''' and one COMPONENT (Text, Comment, CALCULATION_LIST) per component, then the appended XML.
    ''' Files of another format are read through the converter registered for their extension.
    ''' </summary>
    Public Class StructureData

        Private ReadOnly mAssembly As Assembly
        Private ReadOnly mPositionType As Type
        Private mProject As New StructureProject
        Private mRoot As New StructureComponent
        Private mSelected As StructureElement
        Private mActiveForm As Form
        Private mChanged As Boolean
        Private ReadOnly mConverters As New Dictionary(Of String, IFileXMLConverter)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Raised after the selected element changed.</summary>
        Public Event SelectedElementChanged As EventHandler
        ''' <summary>Raised when the new selected element is of another type than the old one.</summary>
        Public Event SelectedElementTypeChanged As EventHandler
        ''' <summary>Raised when elements were added, replaced, removed or the whole tree was replaced.</summary>
        Public Event StructureChanged As EventHandler

        ''' <param name="positionAssembly">The assembly holding the position class.</param>
        ''' <param name="positionTypeName">The full name of the position class; empty takes the
        ''' first class of the assembly derived from StructurePosition.</param>
        Public Sub New(positionAssembly As Assembly, positionTypeName As String)
            mAssembly = positionAssembly
            If String.IsNullOrEmpty(positionTypeName) Then
                mPositionType = positionAssembly.GetTypes().FirstOrDefault(Function(t) Not t.IsAbstract AndAlso GetType(StructurePosition).IsAssignableFrom(t))
            Else
                mPositionType = positionAssembly.GetType(positionTypeName, True)
            End If
        End Sub

#Region "Properties"
        ''' <summary>The extension of the project file, without the dot, e.g. "HIT".</summary>
        Public Property DefaultFileExtension As String = String.Empty

        ''' <summary>Supplies XML that is appended to the document.</summary>
        Public Property AppendXMLString As Func(Of String)

        Public Overridable Property Changed As Boolean
            Get
                Return mChanged
            End Get
            Set(value As Boolean)
                mChanged = value
            End Set
        End Property

        ''' <summary>Converters for files of another format, keyed by file extension.</summary>
        Public ReadOnly Property FileConverterList As Dictionary(Of String, IFileXMLConverter)
            Get
                Return mConverters
            End Get
        End Property

        Public ReadOnly Property Project As StructureProject
            Get
                Return mProject
            End Get
        End Property

        Public ReadOnly Property RootComponent As StructureComponent
            Get
                Return mRoot
            End Get
        End Property

        ''' <summary>
        ''' The element being edited. Setting it tells the active input form before and after the
        ''' change, and raises SelectedElementTypeChanged and SelectedElementChanged.
        ''' </summary>
        Public Property SelectedElement As StructureElement
            Get
                Return mSelected
            End Get
            Set(value As StructureElement)
                If value Is mSelected Then Return
                Dim handling = TryCast(mActiveForm, IDataSelectedElementHandling)
                If handling IsNot Nothing AndAlso mSelected IsNot Nothing Then handling.DataSelectedElementChanging(Me, EventArgs.Empty)
                Dim oldType As Type = If(mSelected Is Nothing, Nothing, mSelected.GetType())
                mSelected = value
                If value IsNot Nothing AndAlso value.GetType() IsNot oldType Then RaiseEvent SelectedElementTypeChanged(Me, EventArgs.Empty)
                RaiseEvent SelectedElementChanged(Me, EventArgs.Empty)
                handling = TryCast(mActiveForm, IDataSelectedElementHandling)
                If handling IsNot Nothing AndAlso value IsNot Nothing Then handling.DataSelectedElementChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The component that new positions go into: the selected component, the
        ''' component of the selected position, or the root.</summary>
        Public ReadOnly Property CurrentComponent As StructureComponent
            Get
                If TypeOf mSelected Is StructureComponent Then Return DirectCast(mSelected, StructureComponent)
                If mSelected IsNot Nothing AndAlso mSelected.Parent IsNot Nothing Then Return mSelected.Parent
                Return mRoot
            End Get
        End Property

        ''' <summary>Restoration files left by earlier runs, newest first.</summary>
        Public ReadOnly Property RestorationFiles As FileInfo()
            Get
                Dim folder As New DirectoryInfo(RestorationFolder)
                If Not folder.Exists Then Return New FileInfo() {}
                Return folder.GetFiles("*." & DefaultFileExtension).OrderByDescending(Function(f) f.LastWriteTimeUtc).ToArray()
            End Get
        End Property

        Private ReadOnly Property RestorationFolder As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), mAssembly.GetName().Name, "Restoration")
            End Get
        End Property

        Private ReadOnly Property CalculationTag As String
            Get
                Return DefaultFileExtension.ToUpperInvariant() & "_CALCULATION"
            End Get
        End Property
#End Region

#Region "Input forms"
        ''' <summary>Hides the input form shown so far and shows the given one.</summary>
        Public Sub ActivateForm(form As Form)
            If form Is mActiveForm Then Return
            If mActiveForm IsNot Nothing Then mActiveForm.Hide()
            mActiveForm = form
            form.Show()
        End Sub
#End Region

#Region "Elements"
        ''' <summary>A new position: a copy of StructureComponent.SpecificationForNewPosition, or a new
        ''' instance of the position class.</summary>
        Public Function NewPosition(text As String) As StructurePosition
            Dim position As StructurePosition
            If StructureComponent.SpecificationForNewPosition IsNot Nothing Then
                position = DirectCast(StructureComponent.SpecificationForNewPosition.Clone(), StructurePosition)
            Else
                position = DirectCast(Activator.CreateInstance(mPositionType), StructurePosition)
            End If
            position.Text = text
            Return position
        End Function

        ''' <summary>Adds a copy of the element to the current component and selects it.</summary>
        Public Sub AddElement(element As StructureElement)
            Dim copy = element.Clone()
            CurrentComponent.Add(copy)
            Changed = True
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            SelectedElement = copy
        End Sub

        ''' <summary>Puts a copy of newElement in the place of oldElement.</summary>
        Public Sub ReplaceElement(oldElement As StructureElement, newElement As StructureElement, selectNew As Boolean)
            Dim parent = If(oldElement.Parent, mRoot)
            Dim copy = newElement.Clone()
            copy.Parent = parent
            parent.List(parent.List.IndexOf(oldElement)) = copy
            Changed = True
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            If selectNew Then
                SelectedElement = copy
            ElseIf mSelected Is oldElement Then
                mSelected = copy
            End If
        End Sub

        Public Sub RemoveElement(element As StructureElement)
            Dim parent = If(element.Parent, mRoot)
            Dim index = parent.List.IndexOf(element)
            parent.List.RemoveAt(index)
            Changed = True
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            If mSelected Is element Then
                If parent.List.Count > 0 Then
                    SelectedElement = parent.List(Math.Min(index, parent.List.Count - 1))
                Else
                    SelectedElement = If(parent Is mRoot, DirectCast(mProject, StructureElement), parent)
                End If
            End If
        End Sub

        Public Function AddComponent(text As String) As StructureComponent
            Dim component As New StructureComponent With {.Text = text}
            CurrentComponent.Add(component)
            Changed = True
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            Return component
        End Function

        ''' <summary>Renames the element; the active input form, where it shows this element, reads it anew.</summary>
        Public Sub RenameElement(element As StructureElement, text As String)
            Dim handling = If(element Is mSelected, TryCast(mActiveForm, IDataSelectedElementHandling), Nothing)
            If handling IsNot Nothing Then handling.DataSelectedElementChanging(Me, EventArgs.Empty)
            element.Text = text
            Changed = True
            If handling IsNot Nothing Then handling.DataSelectedElementChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The element of the current component with the given caption, or Nothing.</summary>
        Public Function CurrentComponentContains(text As String) As StructureElement
            Return CurrentComponent.List.FirstOrDefault(Function(e) String.Equals(e.Text, text, StringComparison.Ordinal))
        End Function

        ''' <summary>Starts a new project with one new position "1", which is selected.</summary>
        Public Sub Clear()
            mProject = New StructureProject
            mRoot = New StructureComponent
            mSelected = Nothing
            mRoot.Add(NewPosition("1"))
            mChanged = False
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            SelectedElement = mRoot.List(0)
        End Sub
#End Region

#Region "XML"
        ''' <summary>The whole document.</summary>
        Public Function GetXML() As String
            Dim sb As New StringBuilder()
            AppendHeader(sb)
            AppendList(sb, mRoot)
            If AppendXMLString IsNot Nothing Then sb.Append(AppendXMLString.Invoke())
            sb.Append("</DOCUMENT>")
            Return sb.ToString()
        End Function

        ''' <summary>A document holding the project header and the one given position (for logs).</summary>
        Public Function GetDataXML(values As IDataXMLValues) As String
            Dim sb As New StringBuilder()
            AppendHeader(sb)
            sb.Append("<CALCULATION_LIST>")
            If values IsNot Nothing Then
                sb.Append("<" & CalculationTag & ">")
                If TypeOf values Is DataElement Then sb.Append(ValueString("Text", DirectCast(values, DataElement).Text))
                sb.Append(values.GetXMLValues())
                sb.Append("</" & CalculationTag & ">")
            End If
            sb.Append("</CALCULATION_LIST></DOCUMENT>")
            Return sb.ToString()
        End Function

        Private Sub AppendHeader(sb As StringBuilder)
            sb.Append("<?xml version=""1.0"" encoding=""utf-8""?><DOCUMENT><HEADER>")
            sb.Append(ValueString("Version", mAssembly.GetName().Version.ToString()))
            sb.Append("<Project>")
            For i = 0 To mProject.BP.Length - 1
                sb.Append(ValueString("BP_" & i, mProject.BP(i)))
            Next
            For i = 0 To mProject.Adr.Length - 1
                sb.Append(ValueString("Adr_" & i, mProject.Adr(i)))
            Next
            sb.Append(ValueString("PrNr", mProject.PrNr))
            sb.Append("</Project></HEADER>")
        End Sub

        Private Sub AppendList(sb As StringBuilder, component As StructureComponent)
            sb.Append("<CALCULATION_LIST>")
            For Each element In component.List
                If TypeOf element Is StructureComponent Then
                    sb.Append("<COMPONENT>")
                    sb.Append(ValueString("Text", element.Text))
                    sb.Append(ValueString("Comment", DirectCast(element, StructureComponent).Comment))
                    AppendList(sb, DirectCast(element, StructureComponent))
                    sb.Append("</COMPONENT>")
                ElseIf TypeOf element Is StructurePosition Then
                    sb.Append("<" & CalculationTag & ">")
                    sb.Append(ValueString("Text", element.Text))
                    sb.Append(DirectCast(element, StructurePosition).GetXMLValues())
                    sb.Append("</" & CalculationTag & ">")
                End If
            Next
            sb.Append("</CALCULATION_LIST>")
        End Sub

        Private Shared Function ValueString(key As String, value As String) As String
            Return String.Format("<{0} value=""{1}"" />", key, SecurityElement.Escape(If(value, String.Empty)))
        End Function

        Private Shared Function ReadValue(node As XmlNode, key As String) As String
            Dim attribute = node.SelectSingleNode(key & "/@value")
            Return If(attribute Is Nothing, String.Empty, attribute.Value)
        End Function

        Private Sub ReadDocument(document As XmlDocument)
            Dim project As New StructureProject
            Dim header = document.SelectSingleNode("/DOCUMENT/HEADER/Project")
            If header IsNot Nothing Then
                For i = 0 To project.BP.Length - 1
                    project.BP(i) = ReadValue(header, "BP_" & i)
                Next
                For i = 0 To project.Adr.Length - 1
                    project.Adr(i) = ReadValue(header, "Adr_" & i)
                Next
                project.PrNr = ReadValue(header, "PrNr")
            End If
            Dim root As New StructureComponent
            Dim list = document.SelectSingleNode("/DOCUMENT/CALCULATION_LIST")
            If list IsNot Nothing Then ReadList(list, root)
            mProject = project
            mRoot = root
            mSelected = Nothing
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
            SelectedElement = If(FirstPosition(root), DirectCast(root, StructureElement))
        End Sub

        Private Sub ReadList(list As XmlNode, component As StructureComponent)
            For Each node As XmlNode In list.ChildNodes
                If node.NodeType <> XmlNodeType.Element Then Continue For
                If node.Name = "COMPONENT" Then
                    Dim child As New StructureComponent With {.Text = ReadValue(node, "Text"), .Comment = ReadValue(node, "Comment")}
                    component.Add(child)
                    Dim childList = node.SelectSingleNode("CALCULATION_LIST")
                    If childList IsNot Nothing Then ReadList(childList, child)
                ElseIf node.Name.EndsWith("_CALCULATION", StringComparison.Ordinal) Then
                    Dim position = DirectCast(Activator.CreateInstance(mPositionType), StructurePosition)
                    position.Text = ReadValue(node, "Text")
                    position.SetXMLValues(node)
                    component.Add(position)
                End If
            Next
        End Sub

        Private Shared Function FirstPosition(component As StructureComponent) As StructureElement
            For Each element In component.List
                If TypeOf element Is StructurePosition Then Return element
                If TypeOf element Is StructureComponent Then
                    Dim found = FirstPosition(DirectCast(element, StructureComponent))
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function
#End Region

#Region "Files"
        ''' <summary>
        ''' Reads a project file. An XML file is read directly; any other file goes through the
        ''' converter registered for its extension.
        ''' </summary>
        Public Sub Load(fileName As String)
            Dim document As New XmlDocument()
            If IsXmlFile(fileName) Then
                document.Load(fileName)
            Else
                Dim converter As IFileXMLConverter = Nothing
                If Not mConverters.TryGetValue(Path.GetExtension(fileName).TrimStart("."c), converter) Then
                    Throw New NotSupportedException("No converter for " & fileName)
                End If
                converter.Load(fileName)
                document.LoadXml(converter.OuterXml)
            End If
            ReadDocument(document)
            Changed = False
        End Sub

        Private Shared Function IsXmlFile(fileName As String) As Boolean
            Using stream = File.OpenRead(fileName)
                Dim b = stream.ReadByte()
                ' Skips a byte-order mark and leading white space.
                While b = &HEF OrElse b = &HBB OrElse b = &HBF OrElse b = &HFE OrElse b = &HFF OrElse (b >= 0 AndAlso Char.IsWhiteSpace(ChrW(b)))
                    b = stream.ReadByte()
                End While
                Return b = AscW("<"c)
            End Using
        End Function

        Public Sub Save(fileName As String)
            File.WriteAllText(fileName, GetXML(), New UTF8Encoding(False))
            Changed = False
        End Sub

        ''' <summary>Writes the document to a new restoration file (after a crash).</summary>
        Public Sub SaveRestoration()
            Directory.CreateDirectory(RestorationFolder)
            File.WriteAllText(Path.Combine(RestorationFolder, DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & "." & DefaultFileExtension), GetXML(), New UTF8Encoding(False))
        End Sub

        ''' <summary>Reads a restoration file, then deletes all restoration files.</summary>
        Public Sub LoadRestoration(fileName As String)
            Load(fileName)
            For Each file In RestorationFiles
                file.Delete()
            Next
        End Sub
#End Region

    End Class

End Namespace
