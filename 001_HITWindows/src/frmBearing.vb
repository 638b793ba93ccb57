' Designer-side part of a bearing input view, derived from frmViewBase and implementing IView. It
' declares the controls for notch start and end, edge element length, and height offset type and
' width in the X and Y directions, plus matching grid columns for each direction. It also holds
' per-direction lists of BearingPart, the bearing data object, editing text boxes, the decimal
' separator and the language service. Dispose releases the designer's component container before
' handing off to the base form.
Imports System.Windows.Forms
Imports SellaVia.Windows
Imports SellaVia.Common
Imports SellaVia.Kernel


Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBearing
    Inherits frmViewBase
    Implements IView

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer registered no components, so it is checked
        ' before use; when disposing is False (finalizer path), other managed objects must not be
        ' touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so that frmViewBase can release its own resources too.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach through Handles clauses, so renaming one of these
    ''' fields also requires updating those clauses.
    ''' </summary>
    Friend WithEvents Line3D8 As SellaVia.Windows.Line3D
    Friend WithEvents txtNotchEnd As SellaVia.Windows.NumEditNL
    Friend WithEvents txtNotchStart As SellaVia.Windows.NumEditNL
    Friend WithEvents EdgeElementLengthPanel As System.Windows.Forms.Panel
    Friend WithEvents lbEdgeElementLength As SellaVia.Windows.IndexLabel
    Friend WithEvents cbxEdgeElementLength As System.Windows.Forms.ComboBox
    Friend WithEvents Line3D9 As SellaVia.Windows.Line3D
    Friend WithEvents BearingTabBackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlHeightOffset As System.Windows.Forms.Panel
    Friend WithEvents lblHeightOffsetX As SellaVia.Windows.IndexLabel
    Friend WithEvents txtHeightOffsetWidthX As SellaVia.Windows.NumEditNL
    Friend WithEvents lblHeightOffsetWidthX As SellaVia.Windows.IndexLabel
    Friend WithEvents Line3D10 As SellaVia.Windows.Line3D
    Friend WithEvents cbxHeightOffsetTypeX As System.Windows.Forms.ImageCombo
    Friend WithEvents HeightOffsetTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents pnlHeightOffsetY As System.Windows.Forms.Panel
    Friend WithEvents cbxHeightOffsetTypeY As System.Windows.Forms.ImageCombo
    Friend WithEvents Line3D11 As SellaVia.Windows.Line3D
    Friend WithEvents txtHeightOffsetWidthY As SellaVia.Windows.NumEditNL
    Friend WithEvents lblHeightOffsetWidthY As SellaVia.Windows.IndexLabel
    Friend WithEvents lblHeightOffsetY As SellaVia.Windows.IndexLabel
    Friend WithEvents pnlBearingType As System.Windows.Forms.Panel
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    ''' <summary>
    ''' Both the X_ and Y_ sets have seven columns in the same order (Nr, x0, L, support type,
    ''' height offset, component width, concrete cover), so a change to one set should be mirrored
    ''' in the other.
    ''' </summary>
    Friend WithEvents X_Nr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_x0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_SupportType As SellaVia.Windows.ImageComboBoxColumn
    Friend WithEvents X_HeightOffset As SellaVia.Windows.ImageComboBoxColumn
    Friend WithEvents X_ComponentWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_ConcreteCover As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Y_Nr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y_x0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y_L As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y_SupportType As SellaVia.Windows.ImageComboBoxColumn
    Friend WithEvents Y_HeightOffset As SellaVia.Windows.ImageComboBoxColumn
    Friend WithEvents Y_ComponentWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y_ConcreteCover As System.Windows.Forms.DataGridViewComboBoxColumn

#Region "Fields"
    Private mXBearing As List(Of BearingPart)
    Private mYBearing As List(Of BearingPart)
    Private m_BearingData As IBearingData
    Private EditingControlX As TextBox
    Private EditingControlY As TextBox
    Private NumberDecimalSeparator As Char
    ''' <summary>
    ''' Created when the form is constructed rather than in designer code.
    ''' </summary>
    Private m_yBearingSupportTypeImageList As New ImageList
    Private m_LanguageService As ILanguageService
    Private m_init As Boolean
#End Region

End Class
