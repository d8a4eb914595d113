' Stand-in for CCMServerLib's CCMDataGridView: the grid wrapper the DGV* grids inherit. It puts the
' columns a grid asks for on a DataGridView bound to a CCMDataTable's table, and serves as a
' dialog owner (the grid's window).
Namespace CCMServerLib

    Public Class CCMDataGridView
        Implements IWin32Window

        Public ReadOnly Property DGV As DataGridView
        Public ReadOnly Property CCMDT As CCMDataTable

        Public Sub New(baseTable As CCMDataTable)
            Me.New(New DataGridView, baseTable)
        End Sub

        Public Sub New(dgview As DataGridView, baseTable As CCMDataTable)
            DGV = dgview
            CCMDT = baseTable
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return DGV.Handle
            End Get
        End Property

        Public Sub AddDBColumn(field As String, tableName As String, header As String, width As Integer)
            AddColumn(New DataGridViewTextBoxColumn With {.DataPropertyName = field, .ReadOnly = True}, field, header, width)
        End Sub

        Public Sub AddHiddenDBColumn(field As String, tableName As String, header As String, width As Integer)
            AddColumn(New DataGridViewTextBoxColumn With {.DataPropertyName = field, .ReadOnly = True, .Visible = False}, field, header, width)
        End Sub

        ''' <summary>An unbound image column; the grid sets each cell's picture in CellFormatting.</summary>
        Public Sub AddImageColumn(name As String, header As String, visible As Boolean, width As Integer)
            AddColumn(New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom, .Visible = visible}, name, header, width)
        End Sub

        ''' <summary>An image column showing img in every cell (the row buttons).</summary>
        Public Sub AddFixedImageColumn(name As String, header As String, img As Image, visible As Boolean, width As Integer)
            AddColumn(New DataGridViewImageColumn With {.Image = img, .Visible = visible}, name, header, width)
        End Sub

        Public Sub AddCheckBoxColumn(name As String, visible As Boolean, width As Integer)
            AddColumn(New DataGridViewCheckBoxColumn With {.Visible = visible}, name, name, width)
        End Sub

        Private Sub AddColumn(c As DataGridViewColumn, name As String, header As String, width As Integer)
            c.Name = name
            c.HeaderText = header
            c.Width = width
            DGV.Columns.Add(c)
        End Sub

        Public Sub InitDGV()
            DGV.AutoGenerateColumns = False
            DGV.AllowUserToAddRows = False
            DGV.AllowUserToDeleteRows = False
            DGV.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            DGV.Dock = DockStyle.Fill
            StartDataBinding()
        End Sub

        Public Sub StartDataBinding()
            DGV.DataSource = CCMDT.Table
        End Sub

        ''' <summary>
        ''' The rows ticked in the grid's check box column where it has one, else the selected rows.
        ''' </summary>
        Public Function GetSelectedRows() As List(Of DataRow)
            Dim hasCheckBox As Boolean = DGV.Columns.OfType(Of DataGridViewCheckBoxColumn).Any()
            Dim rows As New List(Of DataRow)
            For Each r As DataGridViewRow In DGV.Rows
                If If(hasCheckBox, r.Cells.OfType(Of DataGridViewCheckBoxCell).Any(Function(c) True.Equals(c.EditedFormattedValue)), r.Selected) Then
                    rows.Add(CType(r.DataBoundItem, DataRowView).Row)
                End If
            Next
            Return rows
        End Function

        Public Sub SelectNone()
            DGV.ClearSelection()
        End Sub

    End Class

End Namespace
