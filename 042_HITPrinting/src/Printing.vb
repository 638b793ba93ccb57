' Wraps a print item that is created when the service container finishes loading, and passes it
' the current position and container for preview, printing and image export. The position comes
' from the view controller's model, which this object receives after it attaches itself to that
' controller. PrintImagesRefresh renders the result pages with a separate preview option set and a
' busy flag; Preview and Print wait for that flag to clear before they delegate. The export
' methods render the result subject into a list of images and write each page to disk as EMF,
' JPEG, GIF or a file named by the caller. OnContainerLoadFinished must run before any other
' member, because the print item and the container are both Nothing until then.
Imports System.Drawing
Imports System.Drawing.Printing
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Services
Imports SellaVia.Log
Imports HIT.Contract
Imports HIT.Project
Imports System.Windows.Forms

Public Class Printing
    Implements IPrinting
    Implements IView
    Implements IDSIPrintingService
    Implements IDelayLoadService

    ''' <summary>
    ''' Lock held only by PrintImagesRefresh, so two refreshes cannot overlap; Preview and Print do
    ''' not take it and instead poll isPrintImagesRefresh.
    ''' </summary>
    Private syncObject As Object = New Object()
    ''' <summary>
    ''' True only while PrintImagesRefresh is rendering; the Preview and Print overloads spin on it.
    ''' </summary>
    Private isPrintImagesRefresh As Boolean
    ''' <summary>
    ''' 标识
    ''' </summary>
#Region "IName"
    Public ReadOnly Property Name() As String Implements IService.Name
        Get
            ' Gives the runtime type name, so a derived class reports its own name rather than
            ' "Printing".
            Return Me.GetType().Name
        End Get
    End Property
#End Region


#Region "IPrint"

    Private _PrintSubject As EPrintSubject
    Private _PrintingSubject As IPrintingSubject = Nothing
    Private _PrintPreviewDialogBounds As System.Nullable(Of Rectangle) = Nothing
    Private _PrintPreviewWondowState As FormWindowState = FormWindowState.Maximized
    Private _PrintOrPreView As PrintOrPreView


    ''' <summary>
    ''' 打印选项
    ''' </summary>
    Public ReadOnly Property Options() As IPrintOption Implements IPrinting.Options
        Get
            ' Nothing until OnContainerLoadFinished has created the print item.
            If PrintingItem IsNot Nothing Then Return PrintingItem.ResultPrintOptions
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Explicit interface member that exposes the private PrintingItem property.
    ''' </summary>
    Private ReadOnly Property IPrinting_PrintingItem() As IPrintingItem Implements IPrinting.PrintingItem
        Get
            Return Me.PrintingItem
        End Get
    End Property
#End Region

#Region "MemberVariables"
    ''' <summary>
    ''' 模型
    ''' </summary>
    Private m_printing As IPrintingItem = Nothing
    ''' <summary>
    ''' Set only through ModelPropertyChanged and passed as the position to every print item call.
    ''' </summary>
    Private m_position As HitPosition = Nothing
    ''' <summary>
    ''' PrintImagesRefresh clears this list and then replaces it with the newly rendered pages.
    ''' </summary>
    Private m_ResultPrintImages As IList(Of Image) = New List(Of Image)
#End Region

    ''' <summary>
    ''' The same instance is reused on every refresh. Only Address is copied in from the live
    ''' options each time, so its other settings carry over between refreshes.
    ''' </summary>
    Private _PreViewResultPrintOptions As IResultPrintOption = New ResultPrintOption()

#Region "Properties"
    Private Property PrintingItem() As IPrintingItem
        <System.Diagnostics.DebuggerStepThrough()>
        Get
            Return m_printing
        End Get
        Set(value As IPrintingItem)
            ' The same instance is not reassigned; nothing else happens in either case.
            If Not ReferenceEquals(PrintingItem, value) Then
                m_printing = value
            End If
        End Set
    End Property

    Private Property Position() As HitPosition
        Get
            Return m_position
        End Get
        Set(value As HitPosition)
            m_position = value
        End Set
    End Property

#End Region


#Region "IVIew Member"


    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        ' Reacts only to the "IModel" property. The sender must be an IViewController that is also
        ' an IController, otherwise the cast throws. If the model is not a HitPosition, TryCast
        ' sets Position to Nothing.
        If String.Equals(e.PropertyName, "IModel") = True Then
            Position = TryCast((CType(CType(sender, IViewController), IController)).Model, HitPosition)
        End If
    End Sub

    Public Sub executeLongPrinting() Implements IPrinting.executeLongPrinting
        ' The flag is set on the live options and stays set for later renders; the rendered image
        ' list is discarded.
        PrintingItem.ResultPrintOptions.LongPrinting = True
        PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
    End Sub
    Public Sub executeShortPrinting() Implements IPrinting.executeShortPrinting
        PrintingItem.ResultPrintOptions.LongPrinting = False
        PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
    End Sub


#End Region

#Region "IPrinting"
    Public Sub Init(ByVal position As IPosition, ByVal subject As EPrintSubject, ByVal options As IPrintOption, ByVal pageFrame As PageFrame) Implements IMergedPrintingItem.Init
        ' A Nothing PrintingItem also fails this TypeOf test, so Init throws before the merged
        ' item is ever reached.
        If (TypeOf PrintingItem Is IMergedPrintingItem) = False Then
            Throw New InvalidOperationException()
        Else
            If PrintingItem IsNot Nothing Then CType(PrintingItem, IMergedPrintingItem).Init(position, subject, options, pageFrame)
        End If

    End Sub

    Public Sub Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Implements IMergedPrintingItem.Print
        ' Forwards the PrintPage event with a direct cast and no type check, unlike Init.
        CType(PrintingItem, IMergedPrintingItem).Print(sender, e)
    End Sub

#End Region


    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        ' Creates the print item from the loaded container; every printing member depends on this
        ' assignment.
        PrintingItem = New PrintingItem(container)

        m_serviceContainer = container

        Dim vc = container.GetService(Of IViewController)()


        If vc IsNot Nothing Then
            ' Attaching makes the controller call ModelPropertyChanged, which is how Position gets
            ' filled.
            vc.Attach(Me)
        End If
    End Sub

    Public Sub PreView(ByVal subject As EPrintSubject) Implements IPrinting.PreView
        Try
            Me.PreView(subject, Position, m_serviceContainer)
        Catch ex As Exception
            ' The exception is swallowed after it is logged. The data XML is built from the
            ' controller's current model, fetched again here rather than taken from Position.
            LogWriter.Write(ELogType.PRINT, ex, m_serviceContainer.GetService(Of IDataElementService)().Root.GetDataXML(CType(CType((CType(m_serviceContainer.GetService(Of IViewController)(), IController)).Model, HitPosition), IDataXMLValues)))
        End Try
    End Sub

    ''' <summary>
    ''' 直接打印
    ''' </summary>
    Public Sub Print(ByVal subject As EPrintSubject) Implements IPrinting.Print
        Try
            Me.Print(subject, Position, m_serviceContainer)

        Catch ex As Exception
            LogWriter.Write(ELogType.PRINT, ex, m_serviceContainer.GetService(Of IDataElementService)().Root.GetDataXML(CType(CType((CType(m_serviceContainer.GetService(Of IViewController)(), IController)).Model, HitPosition), IDataXMLValues)))
        End Try
    End Sub

    Public Sub PageSettings() Implements IPrinting.PageSettings
        Try
            If PrintingItem IsNot Nothing Then PrintingItem.ShowPageSettingDialog()
        Catch ex As Exception
            ' Logs without data XML, so page-setting errors don't depend on the model being a
            ' HitPosition.
            LogWriter.Write(ELogType.PRINT, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pumps Windows messages while a refresh is running so the UI keeps responding. It does not
    ''' acquire syncObject.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub PreView(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) Implements HIT.Contract.IPrinting.PreView
        While isPrintImagesRefresh
            Application.DoEvents()
        End While
        Me.PrintingItem.Preview(subject, position, serviceContainer)

    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub Print(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) Implements HIT.Contract.IPrinting.Print
        ' Same wait as in PreView, so printing never delegates while a refresh is rendering.
        While isPrintImagesRefresh
            Application.DoEvents()
        End While
        Me.PrintingItem.Print(subject, position, serviceContainer)
    End Sub

    Public Sub PrintImagesRefresh() Implements IPrinting.PrintImagesRefresh
        SyncLock syncObject
            ' The live options are saved so the finally block can put them back after the preview
            ' set has been swapped in.
            Dim oldOption As IResultPrintOption = PrintingItem.ResultPrintOptions
            isPrintImagesRefresh = True
            Try
                ' Clears the list instance that ResultPrintImages callers may still be holding,
                ' before a new list replaces it.
                m_ResultPrintImages.Clear()
                Me._PreViewResultPrintOptions.Address = PrintingItem.ResultPrintOptions.Address
                ' For example, if the live Address is A and LongPrinting is True, the pages are
                ' rendered with Address A and whatever LongPrinting the preview instance holds.
                PrintingItem.ResultPrintOptions = Me._PreViewResultPrintOptions
                m_ResultPrintImages = PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
            Finally
                ' Runs even if PrintEMF throws. In that case ResultPrintImages is left as the
                ' cleared, empty list.
                PrintingItem.ResultPrintOptions = oldOption
                isPrintImagesRefresh = False
            End Try

        End SyncLock
    End Sub

    ''' <summary>
    ''' Assigned in OnContainerLoadFinished; PreView, Print and the export methods pass it on to the
    ''' print item.
    ''' </summary>
    Private m_serviceContainer As IServiceProvider

    Public ReadOnly Property ResultPrintImages As IList(Of Image) Implements IPrinting.ResultPrintImages
        Get
            Return m_ResultPrintImages
        End Get
    End Property

    ''' <summary>
    ''' Raised only when a caller invokes fireRefreshPreviewStarted or fireRefreshPreviewDone;
    ''' nothing in this class calls them.
    ''' </summary>
    Public Event RefreshPreviewStarted As EventHandler Implements IPrinting.RefreshPreviewStarted
    Public Event RefreshPreviewDone As EventHandler Implements IPrinting.RefreshPreviewDone

    Public Sub fireRefreshPreviewStarted()
        RaiseEvent RefreshPreviewStarted(Me, EventArgs.Empty)
    End Sub
    Public Sub fireRefreshPreviewDone()
        RaiseEvent RefreshPreviewDone(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' When given a file name, CopyEnhMetaFile writes the metafile to that file and returns a
    ''' handle to the copy, which the caller must free with DeleteEnhMetaFile.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function CopyEnhMetaFile(ByVal hemfSrc As IntPtr, ByVal lpszFile As String) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteEnhMetaFile(ByVal hemf As IntPtr) As Integer
    End Function

    Public Sub PrintEmf(ByVal subject As EPrintSubject) Implements IPrinting.PrintEmf
        ' Defaults to an "EMF" folder under the current directory with the prefix
        ' "PrintingResults".
        Me.PrintEmf(subject, String.Format("{0}\{1}", System.Environment.CurrentDirectory, "EMF"), "PrintingResults")
    End Sub
    Public Sub PrintEmf(ByVal subject As EPrintSubject, ByVal path As String, ByVal prefix As String) Implements IPrinting.PrintEmf
        path = path.Trim()
        Dim sw As New Stopwatch()
        sw.Start()
        ' The subject argument is not used; the PV_RESULT pages are always rendered.
        Dim emfimages As IList(Of Image) = Me.PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
        Dim index As Integer = 0
        For Each img In emfimages
            index = index + 1
            Dim mwmf As System.Drawing.Imaging.Metafile
            Using memstream As System.IO.MemoryStream = New System.IO.MemoryStream()
                ' The screen device context (window handle zero) serves only as the reference
                ' device for the new metafile and is released before drawing starts.
                Using mGraph As Graphics = Graphics.FromHwndInternal(IntPtr.Zero)
                    Dim mhdc As IntPtr = mGraph.GetHdc()
                    ' The frame is one tenth of the page's physical size, and the drawing is
                    ' scaled back up by 10. For example, a PhysicalDimension width of 2100 gives a
                    ' frame 210 wide.
                    mwmf = New System.Drawing.Imaging.Metafile(memstream, mhdc, New RectangleF(0, 0, img.PhysicalDimension.Width / 10, img.PhysicalDimension.Height / 10), System.Drawing.Imaging.MetafileFrameUnit.Millimeter, System.Drawing.Imaging.EmfType.EmfPlusOnly)
                    mGraph.ReleaseHdc(mhdc)
                    mGraph.Dispose()
                End Using
                ' Replays the source page into the EMF+ recording with high-quality smoothing,
                ' interpolation, pixel offset and compositing.
                Using mdraw As Graphics = Graphics.FromImage(mwmf)
                    mdraw.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                    mdraw.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                    mdraw.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                    mdraw.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
                    Dim mheader As System.Drawing.Imaging.MetafileHeader = mwmf.GetMetafileHeader()
                    mdraw.ScaleTransform(10, 10)
                    mdraw.PageUnit = System.Drawing.GraphicsUnit.Millimeter
                    mdraw.DrawImage(img, 0, 0)
                End Using
            End Using
            ' Once the GDI handle has been taken, the Metafile can no longer be drawn on; only
            ' disposal follows.
            Dim enhMetafileHandle As IntPtr = mwmf.GetHenhmetafile()
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
            ' Makes sure the path ends with a backslash before the file name is appended. The path
            ' must not be empty, because index -1 would throw.
            If path(path.Length - 1) <> "\" Then
                path = path & "\"
            End If
            ' The copy handle is freed as soon as the file is written. With prefix PrintingResults
            ' and index 1, the file is PrintingResults1.emf in the folder.
            DeleteEnhMetaFile(CopyEnhMetaFile(enhMetafileHandle, String.Format("{0}{1}{2}.emf", path, prefix, index)))
            DeleteEnhMetaFile(enhMetafileHandle)
            mwmf.Dispose()
            ' The source page image is disposed together with the metafile built from it.
            img.Dispose()
        Next
        sw.Stop()
    End Sub
    Public Sub PrintJpg(ByVal subject As EPrintSubject) Implements IPrinting.PrintJpg
        Dim sw As New Stopwatch()
        sw.Start()
        ' Uses the same PV_RESULT rendering as PrintEmf but saves each image as it is, without
        ' rebuilding a metafile.
        Dim emfimages As IList(Of Image) = Me.PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
        Dim index As Integer = 0
        For Each img In emfimages
            index = index + 1
            If Not System.IO.Directory.Exists(String.Format("{0}\{1}", System.Environment.CurrentDirectory, "EMF")) Then
                System.IO.Directory.CreateDirectory(String.Format("{0}\{1}", System.Environment.CurrentDirectory, "EMF"))
            End If
            ' For example, page 2 becomes <current directory>\EMF\PrintingResults2.jpg, and an
            ' existing file with that name is overwritten.
            img.Save(String.Format("{0}\{1}\{2}{3}{4}", System.Environment.CurrentDirectory, "EMF", "PrintingResults", index, ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
        Next
        sw.Stop()
    End Sub

    Public Sub PrintGif(ByVal subject As EPrintSubject) Implements IPrinting.PrintGif
        Dim sw As New Stopwatch()
        sw.Start()
        Dim emfimages As IList(Of Image) = Me.PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
        Dim index As Integer = 0
        For Each img In emfimages
            index = index + 1
            If Not System.IO.Directory.Exists(String.Format("{0}\{1}", System.Environment.CurrentDirectory, "EMF")) Then
                System.IO.Directory.CreateDirectory(String.Format("{0}\{1}", System.Environment.CurrentDirectory, "EMF"))
            End If
            ' Same numbering as PrintJpg, for example EMF\PrintingResults1.Gif for the first page.
            img.Save(String.Format("{0}\{1}\{2}{3}{4}", System.Environment.CurrentDirectory, "EMF", "PrintingResults", index, ".Gif"), System.Drawing.Imaging.ImageFormat.Gif)
        Next
        sw.Stop()
    End Sub

    Public Sub PrintImage(ByVal subject As EPrintSubject, ByVal path As String) Implements IPrinting.PrintImage
        path = path.Trim()
        ' For example, "out\page.png" splits into rootpath "out", prefix "page" and suffix ".png",
        ' giving out\page1.png, out\page2.png and so on.
        Dim rootpath As String = System.IO.Path.GetDirectoryName(path)
        Dim prefix As String = System.IO.Path.GetFileNameWithoutExtension(path)
        Dim suffix As String = System.IO.Path.GetExtension(path)
        ' The suffix is compared in upper case, so both ".emf" and ".EMF" go through the metafile
        ' path.
        If suffix.ToUpper() = ".EMF" Then
            Me.PrintEmf(subject, rootpath, prefix)
        Else
            Dim sw As New Stopwatch()
            sw.Start()
            Dim emfimages As IList(Of Image) = Me.PrintingItem.PrintEMF(EPrintSubject.PV_RESULT, Position, m_serviceContainer)
            Dim index As Integer = 0
            Try
                For Each img In emfimages
                    index = index + 1
                    If Not System.IO.Directory.Exists(rootpath) Then
                        System.IO.Directory.CreateDirectory(rootpath)
                    End If
                    If rootpath(rootpath.Length - 1) <> "\" Then
                        rootpath = rootpath & "\"
                    End If
                    ' The extension only names the file. Image.Save(String) encodes in the image's
                    ' own format and falls back to PNG when no encoder exists for it.
                    img.Save(String.Format("{0}{1}{2}{3}", rootpath, prefix, index, suffix))
                    img.Dispose()
                Next
            Catch ex As Exception
                ' The first failure ends the loop and is shown in a WPF message box; pages already
                ' written stay on disk.
                System.Windows.MessageBox.Show(ex.Message, "HIT", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End Try
            sw.Stop()
        End If

    End Sub

    ''' <summary>
    ''' The type of the _PrintOrPreView field.
    ''' </summary>
    Private Enum PrintOrPreView As Integer
        PreView = 0
        Print = 1
    End Enum
End Class
