' A grid control that adds spreadsheet-style keyboard editing: Ctrl+V pastes tab- and
' line-separated text, starting at the top-left of the current selection. Delete blanks the
' selected cells, and Right or Down on the last column or row can grow the grid. Boolean
' properties switch each behaviour on or off; the key handler and the paste routine read them at
' the moment of each call. On the Mono platform Ctrl+V is caught in ProcessKeyEventArgs and raised
' again as KeyDown, so it takes the same paste path. Row headers can be numbered by drawing after
' each row paints, and column headers when a column is added.
Option Explicit On

Imports System.ComponentModel

Public Class DataGridViewEx

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A column and row index pair; the selection helpers set both to -1 when the grid has no
    ''' current cell.
    ''' </summary>
    Public Structure DGV_Cell
        Public Col As Integer
        Public Row As Integer
    End Structure

    ''' <summary>
    ''' Only the KeyDown handler reads this, so calling Paste directly still pastes when it is
    ''' False.
    ''' </summary>
    Private _ClipboardPasteMode As Boolean = True
    <Category("CustomPropaty"), Description("クリップボードのテキスト値を貼り付けるか")> _
    Public Property ClipboardPasteMode() As Boolean
        Get
            Return _ClipboardPasteMode
        End Get
        Set(ByVal Value As Boolean)
            _ClipboardPasteMode = Value
        End Set
    End Property

    Private _CanDelete As Boolean = True
    <Category("CustomPropaty"), Description("データを削除可能")> _
    Public Property CanDelete() As Boolean
        Get
            Return _CanDelete
        End Get
        Set(ByVal Value As Boolean)
            _CanDelete = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, RowPostPaint draws 1-based numbers over the row headers; nothing is stored in the
    ''' header cells.
    ''' </summary>
    Private _AutoNumberingRow As Boolean = False
    <Category("CustomPropaty"), Description("行タイトル自動付加")> _
    Public Property AutoNumberingRow() As Boolean
        Get
            Return _AutoNumberingRow
        End Get
        Set(ByVal Value As Boolean)
            _AutoNumberingRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Numbering is applied in ColumnAdded, so only columns added after this is set get a number.
    ''' </summary>
    Private _AutoNumberingColumn As Boolean = False
    <Category("CustomPropaty"), Description("列タイトル自動付加")> _
    Public Property AutoNumberingColumn() As Boolean
        Get
            Return _AutoNumberingColumn
        End Get
        Set(ByVal Value As Boolean)
            _AutoNumberingColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Read both by the Down key handler and by DGV_Paste, which appends rows when the pasted text
    ''' runs past the last row.
    ''' </summary>
    Private _AutoAddRow As Boolean = False
    <Category("CustomPropaty"), Description("最終行自動追加")> _
    Public Property AutoAddRow() As Boolean
        Get
            Return _AutoAddRow
        End Get
        Set(ByVal Value As Boolean)
            _AutoAddRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Read both by the Right key handler and by DGV_Paste, which appends untitled columns for
    ''' lines wider than the grid.
    ''' </summary>
    Private _AutoAddColumn As Boolean = False
    <Category("CustomPropaty"), Description("最終列自動追加")> _
    Public Property AutoAddColumn() As Boolean
        Get
            Return _AutoAddColumn
        End Get
        Set(ByVal Value As Boolean)
            _AutoAddColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' データグリッドビューの初期化処理(カラム数、行数が0になる)
    ''' </summary>
    Public Sub Init()
        ' Any exception from DGV_Init is discarded, so the grid keeps whatever counts were reached
        ' before the failure.
        Try : DGV_Init(Me, 0, 0) : Catch Ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' データグリッドビューの初期化処理
    ''' </summary>
    ''' <param name="ColumnCount"></param>
    ''' <param name="RowCount"></param>
    Public Sub Init(ByVal ColumnCount As Integer, ByVal RowCount As Integer)
        Try : DGV_Init(Me, ColumnCount, RowCount) : Catch Ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' クリップボードのテキストから貼り付けを行う
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <param name="bSelection"></param>
    ''' <param name="bSelected"></param>
    Public Sub Paste(Optional ByVal sText As String = "", Optional ByVal bSelection As Boolean = False, Optional ByVal bSelected As Boolean = True)
        ' An empty sText makes DGV_Paste read the clipboard. If that text is also empty, its
        ' Substring call throws, and this catch ends the paste with nothing written.
        Try : DGV_Paste(Me, sText, bSelection, bSelected) : Catch Ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' キーボード操作
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DataGridViewEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            '-[CTRL]+[V]:貼付
            If Not e.Alt And Not e.Shift And e.Control And e.KeyCode = Keys.V Then If _ClipboardPasteMode Then Paste()
            '-[DEL] :削除
            If Not e.Alt And Not e.Shift And Not e.Control And e.KeyCode = Keys.Delete Then If _CanDelete Then DGV_SelectionCell_Delete(Me)
            '-[RIGHT]:右
            If _AutoAddColumn Then
                ' If there is no current cell, CurrentCell is Nothing, and the resulting exception
                ' is swallowed by the handler's Try.
                If Not e.Alt And Not e.Shift And Not e.Control And e.KeyCode = Keys.Right Then
                    With Me
                        ' With ColumnCount 5 and the current cell in column index 4, 5 = 4 + 1, so
                        ' a clone of the last column is appended. The clone carries the last
                        ' column's type and settings, and resetting FirstDisplayedCell keeps the
                        ' current cell scrolled into view.
                        If .ColumnCount = .CurrentCell.ColumnIndex + 1 Then
                            .Columns.Add(CType(.Columns(.ColumnCount - 1).Clone, DataGridViewColumn))
                            .FirstDisplayedCell = .CurrentCell
                        End If
                    End With
                End If
            End If
            '-[DOWN] :下
            If _AutoAddRow Then
                If Not e.Alt And Not e.Shift And Not e.Control And e.KeyCode = Keys.Down Then
                    With Me
                        ' With RowCount 10 and the current cell on row index 9, the count becomes
                        ' 11, which appends one empty row.
                        If .RowCount = .CurrentCell.RowIndex + 1 Then
                            .RowCount = .RowCount + 1
                            .FirstDisplayedCell = .CurrentCell
                        End If
                    End With
                End If
            End If
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Set when a Ctrl+V key down is consumed, so that only the matching V key up is swallowed
    ''' afterwards.
    ''' </summary>
    Private _PasteKeyDown As Boolean = False
    ''' <summary>
    ''' Mono's grid begins editing on any letter key, Ctrl+V too, and hands the key to the cell's text
    ''' box before KeyDown. Ctrl+V is raised to KeyDown here instead, once, and its key up is kept from
    ''' the grid, so that it pastes through DataGridViewEx_KeyDown as on Windows.
    ''' </summary>
    Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
        ' Standard Win32 message numbers for key down and key up.
        Const WM_KEYDOWN As Integer = &H100, WM_KEYUP As Integer = &H101
        ' ModifierKeys must equal Control alone, so Ctrl+Shift+V passes through; in edit mode the
        ' key goes on to the cell's editor.
        If m.Msg = WM_KEYDOWN AndAlso CType(m.WParam.ToInt32, Keys) = Keys.V AndAlso ModifierKeys = Keys.Control AndAlso Not IsCurrentCellInEditMode Then
            _PasteKeyDown = True
            ' Raising KeyDown here reaches DataGridViewEx_KeyDown, which pastes only if
            ' ClipboardPasteMode is True; returning True marks the key as handled.
            OnKeyDown(New KeyEventArgs(Keys.Control Or Keys.V))
            Return True
        ElseIf m.Msg = WM_KEYUP AndAlso CType(m.WParam.ToInt32, Keys) = Keys.V AndAlso _PasteKeyDown Then
            _PasteKeyDown = False
            Return True
        End If
        Return MyBase.ProcessKeyEventArgs(m)
    End Function

    Private Sub DataGridViewEx_ColumnAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles Me.ColumnAdded
        If _AutoNumberingColumn Then
            With Me
                ' The column at index 0 gets the title "1". Columns appended by the Right key or
                ' by a paste are numbered the same way.
                .Columns(e.Column.Index).HeaderCell.Value = CStr(e.Column.Index + 1)
            End With
        End If
    End Sub

    Private Sub DataGridViewEx_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles Me.RowsAdded
    End Sub

    Private Sub DataGridViewEx_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles Me.RowsRemoved
    End Sub

    Private Sub DataGridViewEx_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles Me.RowPostPaint
        If _AutoNumberingRow Then
            ' With the header column hidden, there is nowhere to draw the number.
            If RowHeadersVisible = False Then Exit Sub
            Dim rct As Rectangle = e.RowBounds
            ' The rectangle spans the header width at the row's left edge. Inflate(-5, -2) trims 5
            ' px from each side and 2 px from top and bottom, so a 41 px by 22 px header leaves 31
            ' px by 18 px. The number is drawn right-aligned and centred vertically; row index 0
            ' shows "1".
            Dim rct2 As New Rectangle(rct.Left, e.RowBounds.Top, RowHeadersWidth, e.RowBounds.Height)
            rct2.Inflate(-5, -2)

            ' Mono leaves the inherited font and colour of a row empty; the grid's own stand in.
            TextRenderer.DrawText(e.Graphics, _
                (e.RowIndex + 1).ToString, _
                If(e.InheritedRowStyle.Font, Me.Font), rct2, _
                If(e.InheritedRowStyle.ForeColor.IsEmpty, Me.ForeColor, e.InheritedRowStyle.ForeColor), _
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
        End If
    End Sub

    ''' <summary>
    ''' データグリッドビューの初期化処理
    ''' </summary>
    ''' <param name="oDGV"></param>
    ''' <param name="ColumnCount"></param>
    ''' <param name="RowCount"></param>
    Public Sub DGV_Init(ByVal oDGV As DataGridView, Optional ByVal ColumnCount As Integer = 0, Optional ByVal RowCount As Integer = 0)
        With oDGV
            ' Dropping to zero first discards every existing row and column, so no old values
            ' survive into the new shape; columns are then set before rows.
            .ColumnCount = 0 '仮
            .RowCount = 0 '仮
            .ColumnCount = ColumnCount
            .RowCount = RowCount
        End With
    End Sub

    ''' <summary>
    ''' クリップボードのテキストから貼り付けを行う
    ''' </summary>
    ''' <param name="oDGV"></param>
    ''' <param name="sText"></param>
    ''' <param name="bSelection"></param>
    Private Sub DGV_Paste(ByVal oDGV As DataGridView, _
                           Optional ByVal sText As String = "", _
                           Optional ByVal bSelection As Boolean = False, _
                           Optional ByVal bSelected As Boolean = True)
        ' An empty argument falls back to the clipboard text, so passing "" can never paste an
        ' empty string.
        Dim sPaste As String = sText
        If sPaste = "" Then sPaste = Clipboard.GetText

        '改行コードでsplit->row行へ(最後の改行が最終空改行にならないように調整)
        sPaste = sPaste.Replace(vbCrLf, vbLf)
        ' CRLF and lone CR both become LF. One trailing LF is then dropped, so "1\t2\r\n3\t4\r\n"
        ' yields the two lines "1\t2" and "3\t4" rather than a third, empty line.
        sPaste = sPaste.Replace(vbCr, vbLf)
        If sPaste.Substring(sPaste.Length - 1, 1) = vbLf Then sPaste = sPaste.Remove(sPaste.Length - 1, 1)
        Dim sLines() As String = Split(sPaste, vbLf)
        'タブコードでsplit->col列へ
        Dim SelectionCell As DGV_Cell
        ' The start is the minimum column and minimum row over all selected cells. For a ragged
        ' selection it may not be a selected cell itself. With no current cell it is (-1, -1), and
        ' the first write then throws.
        Dim SelectionSt As DGV_Cell = DGV_SelectionCell_St(oDGV)
        ' With bSelection True, writes are clipped to the selection's bottom-right corner. When
        ' exactly one cell is selected, the bound becomes the grid's last row and column, so only
        ' the grid's size limits the paste.
        If bSelection = True Then
            If oDGV.GetCellCount(DataGridViewElementStates.Selected) = 1 Then
                SelectionCell.Row = oDGV.RowCount - 1
                SelectionCell.Col = oDGV.ColumnCount - 1
            Else
                SelectionCell = DGV_SelectionCell_En(oDGV)
            End If
        End If
        Dim i As Integer
        ' When AllowUserToAddRows is True, the last row is the new-row placeholder, and i = 2
        ' keeps it out of the writable range. For example, with RowCount 6, rows 0 to 4 take text,
        ' and row index 5 either appends a row or stops the paste.
        If AllowUserToAddRows Then 'AllowUserToAddRows=true
            i = 2
        Else
            i = 1
        End If
        Dim DGVRowIndex As Integer = SelectionSt.Row
        For Each sLine As String In sLines
            If DGVRowIndex > oDGV.RowCount - i Then
                If Me._AutoAddRow Then
                    oDGV.Rows.Add()
                Else
                    Exit For
                End If
            End If
            ' The first line that falls below the selection ends the whole paste, not just that
            ' line.
            If bSelection And SelectionCell.Row < DGVRowIndex Then Exit For
            Dim DGVColumnIndex As Integer = SelectionSt.Col

            Dim sCells() As String = Split(sLine, vbTab)
            For Each sCell As String In sCells
                ' Cells past the last column are dropped unless AutoAddColumn is True.
                If DGVColumnIndex > oDGV.ColumnCount - 1 Then
                    If Me._AutoAddColumn Then
                        oDGV.Columns.Add("", "")
                    Else
                        Exit For
                    End If
                End If
                If bSelection And SelectionCell.Col < DGVColumnIndex Then Exit For
                ' Item takes the column index before the row index. Setting Selected adds pasted
                ' cells to the existing selection without clearing the cells already selected.
                With oDGV.Item(DGVColumnIndex, DGVRowIndex)
                    .Value = sCell
                    .Selected = bSelected
                End With
                DGVColumnIndex += 1
            Next

            DGVRowIndex += 1
        Next
    End Sub

    Private Sub DGV_SelectionCell_Delete(ByVal oDGV As DataGridView)
        With oDGV
            ' Each selected cell gets an empty string rather than Nothing.
            For Each oCell As DataGridViewCell In .SelectedCells
                oCell.Value = ""
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns the top-left corner of the selection's bounding box, with the column and row
    ''' minimised separately. Selected cells at (col 2, row 5) and (col 4, row 3) give (2, 3).
    ''' </summary>
    Private Function DGV_SelectionCell_St(ByVal oDGV As DataGridView) As DGV_Cell
        Dim oDGVCell As DGV_Cell
        With oDGV
            If .CurrentCell Is Nothing Then
                oDGVCell.Col = -1
                oDGVCell.Row = -1
            Else
                oDGVCell.Col = .SelectedCells.Item(0).ColumnIndex
                oDGVCell.Row = .SelectedCells.Item(0).RowIndex
                Dim DGVColumnIndex As Integer
                Dim DGVRowIndex As Integer
                For I As Integer = 1 To .SelectedCells.Count - 1
                    DGVColumnIndex = .SelectedCells.Item(I).ColumnIndex
                    DGVRowIndex = .SelectedCells.Item(I).RowIndex
                    If oDGVCell.Col > DGVColumnIndex Then oDGVCell.Col = DGVColumnIndex 'ColumnIndex  min
                    If oDGVCell.Row > DGVRowIndex Then oDGVCell.Row = DGVRowIndex       'RowIndex     min
                Next I
            End If
            Return oDGVCell
        End With
    End Function

    ''' <summary>
    ''' The maximum counterpart of DGV_SelectionCell_St: the same cells (2, 5) and (4, 3) give (4,
    ''' 5).
    ''' </summary>
    Private Function DGV_SelectionCell_En(ByVal oDGV As DataGridView) As DGV_Cell
        Dim oDGVCell As DGV_Cell
        With oDGV
            If .CurrentCell Is Nothing Then
                oDGVCell.Col = -1
                oDGVCell.Row = -1
            Else
                oDGVCell.Col = .SelectedCells.Item(0).ColumnIndex
                oDGVCell.Row = .SelectedCells.Item(0).RowIndex
                Dim DGVColumnIndex As Integer
                Dim DGVRowIndex As Integer
                For I As Integer = 1 To .SelectedCells.Count - 1
                    DGVColumnIndex = .SelectedCells.Item(I).ColumnIndex
                    DGVRowIndex = .SelectedCells.Item(I).RowIndex
                    If oDGVCell.Col < DGVColumnIndex Then oDGVCell.Col = DGVColumnIndex 'ColumnIndex  max
                    If oDGVCell.Row < DGVRowIndex Then oDGVCell.Row = DGVRowIndex       'RowIndex     max
                Next I
            End If
            Return oDGVCell
        End With
    End Function

    ''' <summary>
    ''' Clears every selected cell, selects the single cell at the given indexes and gives the grid
    ''' focus. An out-of-range index throws after the clear, and the catch leaves the grid with no
    ''' selection.
    ''' </summary>
    Private Sub DGV_SelectFocus(ByVal oDGV As DataGridView, ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
        Try
            With oDGV
                For Each oCell As DataGridViewCell In .SelectedCells
                    oCell.Selected = False
                Next
                .Item(ColumnIndex, RowIndex).Selected = True
                .Select()
            End With
        Catch Ex As Exception
        End Try
    End Sub

End Class
