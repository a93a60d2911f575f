' Stand-in for the Infragistics Windows Forms controls: Infragistics.Win.UltraWinGrid.UltraGrid, built over
' System.Windows.Forms.DataGridView. DataBind shows the first table of the bound DataSet, raises
' InitializeLayout, then applies the column settings made on DisplayLayout.Bands(0).Columns(name)
' (caption, width, format, read-only, auto-size). The other layout members are stored only.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Forms

Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit
        ActivateOnly
        NoEdit
        Disabled
    End Enum

    Public Enum CellClickAction
        [Default]
        EditAndSelectText
    End Enum

    Public Enum HeaderClickAction
        [Default]
        SortMulti
    End Enum

    Public Enum ScrollBounds
        [Default]
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default]
        Immediate
    End Enum

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class UltraGrid
        Inherits DataGridView
        Implements ISupportInitialize

        Private _dataSource As Object

        Public Event InitializeLayout(sender As Object, e As InitializeLayoutEventArgs)

        Public ReadOnly Property DisplayLayout As New UltraGridLayout()

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
        End Sub

        ' The data to show; a DataSet shows its first table. Takes effect on DataBind.
        Public Shadows Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
            End Set
        End Property

        Public Sub DataBind()
            Dim source As Object = _dataSource
            Dim ds As DataSet = TryCast(source, DataSet)
            If ds IsNot Nothing Then source = If(ds.Tables.Count > 0, ds.Tables(0), Nothing)
            If BindingContext Is Nothing Then BindingContext = New BindingContext()
            MyBase.DataSource = source

            Dim band As New UltraGridBand()
            For Each gridColumn As DataGridViewColumn In MyBase.Columns
                band.Columns.Add(New UltraGridColumn(gridColumn))
            Next
            DisplayLayout.Bands.Clear()
            DisplayLayout.Bands.Add(band)

            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs())

            For Each column As UltraGridColumn In band.Columns
                column.Apply(Me)
            Next
        End Sub

        ''' <summary>
        ''' Empty: because UltraGrid implements ISupportInitialize again, designer calls through the
        ''' interface reach this pair instead of DataGridView's own BeginInit and EndInit, so
        ''' nothing is deferred during initialization.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraGridLayout
        Public Property Appearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public ReadOnly Property GroupByBox As New GroupByBox()
        Public ReadOnly Property Override As New UltraGridOverride()
        ' Filled by DataBind: one band, the bound table.
        Public ReadOnly Property Bands As New List(Of UltraGridBand)
    End Class

    Public Class GroupByBox
        Public Property Appearance As Appearance
        Public Property BandLabelAppearance As Appearance
        Public Property PromptAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As Appearance
        Public Property ActiveRowAppearance As Appearance
        Public Property CardAreaAppearance As Appearance
        Public Property CellAppearance As Appearance
        Public Property GroupByRowAppearance As Appearance
        Public Property HeaderAppearance As Appearance
        Public Property RowAppearance As Appearance
        Public Property TemplateAddRowAppearance As Appearance
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowSelectors As DefaultableBoolean
    End Class

    Public Class UltraGridBand
        Public ReadOnly Property Columns As New ColumnsCollection()
    End Class

    Public Class ColumnsCollection
        Private ReadOnly _columns As New List(Of UltraGridColumn)

        ' The column bound to the named field.
        Default Public ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                For Each column As UltraGridColumn In _columns
                    If String.Equals(column.Key, key, StringComparison.OrdinalIgnoreCase) Then Return column
                Next
                Throw New ArgumentException("No column named " & key, NameOf(key))
            End Get
        End Property

        Friend Sub Add(column As UltraGridColumn)
            _columns.Add(column)
        End Sub

        Friend Function GetEnumerator() As IEnumerator(Of UltraGridColumn)
            Return _columns.GetEnumerator()
        End Function
    End Class

    Public Class ColumnHeader
        Public Property Caption As String
    End Class

    Public Class UltraGridColumn
        Private ReadOnly _gridColumn As DataGridViewColumn
        Private _width As Integer = -1
        Private _autoResize As Boolean

        Friend Sub New(gridColumn As DataGridViewColumn)
            _gridColumn = gridColumn
            Key = If(String.IsNullOrEmpty(gridColumn.DataPropertyName), gridColumn.Name, gridColumn.DataPropertyName)
            Header.Caption = gridColumn.HeaderText
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As New ColumnHeader()
        Public Property Format As String
        Public Property CellActivation As Activation = Activation.AllowEdit

        Public Property Width As Integer
            Get
                Return If(_width >= 0, _width, _gridColumn.Width)
            End Get
            Set(value As Integer)
                ' Only stored: the DataGridView column takes the width when DataBind calls Apply
                ' after InitializeLayout, so a width set later shows nothing, unlike Infragistics,
                ' where setting it changes the column at once.
                _width = value
            End Set
        End Property

        ' Size the column to its header and cells.
        Public Sub PerformAutoResize()
            ' Also only recorded and carried out in that same DataBind pass, whereas Infragistics
            ' sizes the column when the method is called.
            _autoResize = True
        End Sub

        Friend Sub Apply(grid As DataGridView)
            _gridColumn.HeaderText = Header.Caption
            _gridColumn.DefaultCellStyle.Format = Format
            ' ActivateOnly, NoEdit and Disabled all give the same read-only column here, unlike
            ' Infragistics, where Disabled cells cannot be activated at all.
            _gridColumn.ReadOnly = CellActivation <> Activation.AllowEdit
            If _width >= 0 Then _gridColumn.Width = _width
            If _autoResize Then grid.AutoResizeColumn(_gridColumn.Index, DataGridViewAutoSizeColumnMode.AllCells)
        End Sub
    End Class

End Namespace
