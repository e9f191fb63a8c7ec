' Extends the standard ListView into a file list with keyboard shortcuts, file drag-and-drop and a
' record of the last clicked row. Dropped paths pass through the extension filter and a duplicate
' check against existing items, then go out in the DragDropFinish event. The control never adds
' them itself, so the handler decides what to insert. Double-click and Enter raise ShellExecFile
' only when something is selected, leaving the action to the listener. Ctrl+A and Delete act on
' the selection through the same private helpers that the public selection methods wrap.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ErrObject

Public Class ListViewEx
    Inherits ListView

    'プロパティ
    Private _ClickedIndex As Integer = -1
    Private _FileDrop As Boolean = True
    ''' <summary>
    ''' The value "*" means no filtering; any other value is a list of extensions without dots,
    ''' separated by "|", such as "txt|csv".
    ''' </summary>
    Private _FileDropFilter As String = "*"
    Private _AllowDeleteRow As Boolean = True

    <Description("行を削除可能にする"), Category("CustomPropaty")> _
    Public Property AllowDeleteRow() As Boolean
        Get
            Return Me._AllowDeleteRow
        End Get
        Set(ByVal value As Boolean)
            Me._AllowDeleteRow = value
        End Set
    End Property

    <Description("クリックされたインデックスを返す"), Category("CustomPropaty")> _
    Public Property ClickedIndex() As Integer
        Get
            Return Me._ClickedIndex
        End Get
        Set(ByVal value As Integer)
            Me._ClickedIndex = value
        End Set
    End Property

    <Description("ファイルドロップを有効にする"), Category("CustomPropaty")> _
    Public Property FileDrop() As Boolean
        Get
            Return Me._FileDrop
        End Get
        Set(ByVal value As Boolean)
            Me._FileDrop = value
            ' Keeps the base AllowDrop in step, so turning FileDrop off also stops the control
            ' from accepting drags at all.
            Me.AllowDrop = Me._FileDrop
        End Set
    End Property

    <Description("ファイルドロップの拡張子フィルタ"), Category("CustomPropaty")> _
    Public Property FileDropFilter() As String
        Get
            Return Me._FileDropFilter
        End Get
        Set(ByVal value As String)
            Me._FileDropFilter = value
        End Set
    End Property

    'コンストラクタ
    Public Sub New()

        MyBase.New()
        Me.InitializeComponent()

        'デフォルト値の設定
        Me.HideSelection = False
        Me.View = View.Details
        ' Assigned through the property rather than the field so that AllowDrop is switched on as
        ' well.
        Me.FileDrop = True
        Me.MultiSelect = True
        Me.FullRowSelect = True

    End Sub

    'イベントオーバーライド
    Public Event DragDropFinish(ByVal sender As Object, ByVal sFileList() As String)
    ''' <summary>
    ''' Carries only the sender; listeners read SelectedItems themselves to find which rows to act
    ''' on.
    ''' </summary>
    Public Event ShellExecFile(ByVal sender As Object)


    Private Sub ListViewEx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick

        If MyBase.SelectedItems.Count > 0 Then
            RaiseEvent ShellExecFile(Me)
        End If

    End Sub

    Private Sub ListViewEx_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Dim click_Point As New Point(e.X, e.Y)
        ' Recorded on every press of any button; a press on empty space stores -1, so ClickedIndex
        ' reflects only the most recent mouse down.
        Me._ClickedIndex = LV_Click_ListIndex(Me, click_Point)

    End Sub

    Private Sub ListViewEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Each shortcut requires its exact modifier set: Ctrl+Shift+A is ignored, and Delete or
        ' Enter with any modifier held does nothing.
        If e.Control And Not e.Shift And Not e.Alt Then
            If e.KeyCode = Keys.A Then 'Ctrl + A
                MyBase.BeginUpdate()
                LV_SelectAllItem(Me)
                MyBase.EndUpdate()
            End If
        End If

        If Not e.Control And Not e.Shift And Not e.Alt Then

            If e.KeyCode = Keys.Delete Then
                If Me._AllowDeleteRow Then
                    MyBase.BeginUpdate()
                    LV_SelectedItemRemove(Me)
                    MyBase.EndUpdate()
                End If
            End If

            If e.KeyCode = Keys.Return Then 'Enter
                If MyBase.SelectedItems.Count > 0 Then
                    RaiseEvent ShellExecFile(Me)
                End If
            End If

        End If

    End Sub

    Private Sub ListViewEx_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop

        If Me._FileDrop Then

            Dim saved_Cursor As Cursor = MyBase.Cursor
            Dim loop_Item As String
            ' "FileDrop" is the format name that DragOver checks through DataFormats.FileDrop; the
            ' data arrives as an array of dropped paths.
            Dim item_Array() As String = DirectCast(e.Data.GetData("FileDrop", False), String())
            Dim files_List As List(Of String)
            Dim filter_array() As String = Nothing
            Dim i As Integer

            MyBase.Cursor = Cursors.WaitCursor

            ' For example, a filter of "txt|csv" becomes {"*.txt", "*.csv"}; with "*" the array
            ' stays Nothing and is passed on as Nothing.
            If Me._FileDropFilter <> "*" Then
                filter_array = Split(Me._FileDropFilter, "|")
                For i = 0 To filter_array.Length - 1
                    filter_array(i) = "*." & filter_array(i)
                Next
            End If

            files_List = New List(Of String)

            For i = 0 To item_Array.Length - 1 '最後の行まで
                ' Each dropped path is expanded by FS_FileList with the filter patterns before the
                ' duplicate test runs on each result.
                For Each loop_Item In FS_FileList(item_Array(i), True, filter_array)
                    '未追加の場合 (the whole text, not a prefix: "a.txt" is not "a.txt.bak")
                    If MyBase.Items.Count = 0 OrElse MyBase.FindItemWithText(loop_Item, True, 0, False) Is Nothing Then
                        ' The test runs only against items already in the control, with subitems
                        ' included in the search, so two identical paths within a single drop both
                        ' reach the list.
                        files_List.Add(loop_Item)
                    End If
                Next
            Next

            ' The event fires even when every path was filtered out or already present, in which
            ' case it carries an empty array.
            RaiseEvent DragDropFinish(Me, files_List.ToArray)

            MyBase.Cursor = saved_Cursor

        End If

    End Sub

    Private Sub ListViewEx_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver

        If Me._FileDrop Then

            ' When FileDrop is off, this handler leaves the effect as it was.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If

        End If

    End Sub

    ''' <summary>
    ''' The public wrappers swallow any exception, so callers get no sign of failure; unlike the
    ''' Delete key, this removal does not consult AllowDeleteRow.
    ''' </summary>
    Public Sub SelectedItemRemove()

        Try
            Call LV_SelectedItemRemove(Me)
        Catch Ex As Exception
        End Try

    End Sub

    Public Sub SelectAllItem()

        Try
            Call LV_SelectAllItem(Me)
        Catch Ex As Exception
        End Try

    End Sub

    Public Sub SelectAllItem(ByVal bSelect As Boolean)

        Try
            Call LV_SelectAllItem(Me, bSelect)
        Catch Ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the lowest selected index, not the focused one: with rows 5 and 2 selected it
    ''' returns 2, and it returns -1 when nothing is selected.
    ''' </summary>
    Public Function SelectedIndex() As Integer

        Return LV_SelectedIndex(Me)

    End Function

    '■■■■■■■■■
    '■ 選択項目のインデックスを返す
    '■ 未選択の場合は(-1)
    '■■■■■■■■■
    Private Function LV_SelectedIndex(ByVal oListView As ListView) As Integer

        Dim i_Return As Integer = -1
        Dim i_Loop As Integer

        '■ {{{ 説明 }}}
        '■ ListViewコントロールをoListViewとして渡します。
        '■ 渡されたコントロールに選択された項目があった場合に、
        '■ そのインデックスをリターンします。
        '■ MultiSelectがSelectonに設定されている場合を考え
        '■ Forループの先頭でBreakしています。


        With oListView

            ' Linear scan over all items, so the cost grows with the list length rather than with
            ' the size of the selection.
            For i_Loop = 0 To .Items.Count - 1

                If .Items(i_Loop).Selected Then
                    i_Return = i_Loop
                    Exit For
                End If

            Next

        End With

        Return i_Return

    End Function


    '■■■■■■■■■
    '■ 指定された座標をインデックスに変換する
    '■ 座標が上手く取れない場合、(-1)が返ります。
    '■■■■■■■■■
    Private Function LV_Click_ListIndex(ByVal oListView As ListView, ByVal tMouse As Point) As Integer

        Dim i_Return As Integer = -1


        '■ {{{ 説明 }}}
        '■ tMouseは、MouseEventなどのaEで渡されます。
        '■ GetItemAtは、指定された座標にアイテムがあった場合、
        '■ そのアイテムを返します。今回はGetItemAt関数に渡される
        '■ 座標にMouseEventの座標tMouseを渡しています。

        Dim item As ListViewItem

        With oListView
            item = .GetItemAt(tMouse.X, tMouse.Y)
            If Not item Is Nothing Then
                i_Return = item.Index
            End If
            item = Nothing
        End With

        Return i_Return

    End Function

    Private Sub LV_SelectedItemRemove(ByVal oListView As ListView)

        Dim aryList As List(Of Integer) = New List(Of Integer)
        Dim i_Loop As Integer
        Dim row As Integer

        With oListView

            ' The indices are copied first because SelectedIndices changes as rows are removed.
            For Each row In .SelectedIndices
                aryList.Add(row)
            Next

            ' Walking from the end keeps lower indices valid: with rows 1 and 3 selected out of 5,
            ' row 3 goes first, and index 1 still points at the same item.
            For i_Loop = (.Items.Count - 1) To 0 Step -1
                If aryList.IndexOf(i_Loop) >= 0 Then
                    .Items.RemoveAt(i_Loop)
                End If
            Next

        End With

    End Sub

    Private Sub LV_SelectAllItem(ByVal oListView As ListView, Optional ByVal bSelect As Boolean = True)

        Dim i_Loop As Integer

        ' 全項目を選択する
        'BeginUpdate を呼ばないと急激に遅くなる
        With oListView
            ' This update pair is needed when the public wrappers call in, since they open no
            ' update of their own.
            .BeginUpdate()
            For i_Loop = 0 To .Items.Count - 1 Step 1
                .Items(i_Loop).Selected = bSelect
            Next
            .EndUpdate()
        End With

    End Sub

End Class
