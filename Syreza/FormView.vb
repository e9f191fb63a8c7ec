''' <summary>
''' A Windows form that shows table rows handed in through its properties in a grid and exports them
''' either as INSERT statements or as an Excel workbook. The caller must set the properties before
''' the form is shown, because Load reads them to build the grid columns (headed by column names or
''' by comments, per the settings) and to fill the cells by position. Both exports share the Setting
''' object that Load reads from the ini path, and both name their output through Get_OutputFileName,
''' which fills the %T% and %C% placeholders. The option menu edits that same Setting and writes it
''' back to the ini only when the dialog reports an update. The column lists run in parallel with
''' the grid columns, so entry i of each list describes grid column i.
''' </summary>
Public Class FormView

#Region "Constructors"
    Public Sub New()
        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The grid numbers its rows and shades alternate rows; Color.FromArgb(Integer) reads
        ' C_ROW_COLOR as a packed ARGB value, so its top byte is the alpha channel.
        With dgvData
            .AutoNumberingRow = True
            .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(C_ROW_COLOR)
        End With

    End Sub
#End Region

#Region "定数"
    ''' <summary>コメントURL（設定）</summary>
    Private Const C_COMMENT_URL As String = "http://tools.example/"
    ''' <summary>ORACLE sysdate関数</summary>
    Private Const C_ORACLE_SYSDATE As String = "SYSDATE"
    ''' <summary>文字列タイプ</summary>
    Private Const C_TYPE_CHAR As String = "CHAR"
    ''' <summary>文字列タイプ</summary>
    Private Const C_TYPE_VARCHAR2 As String = "VARCHAR2"
    ''' <summary>数値タイプ</summary>
    Private Const C_TYPE_NUMBER As String = "NUMBER"
    ''' <summary>日付タイプ</summary>
    Private Const C_TYPE_DATE As String = "DATE"
    ''' <summary>文字列タイプ</summary>
    Private Const C_TYPE_NCHAR As String = "NCHAR"
    ''' <summary>文字列タイプ</summary>
    Private Const C_TYPE_NVARCHAR2 As String = "NVARCHAR2"
    ''' <summary>日付タイプ</summary>
    Private Const C_TYPE_TIMESTAMP As String = "TIMESTAMP"
    ''' <summary>セル背景色</summary>
    Private Const C_ROW_COLOR As Integer = &HFFD8E4F8
#End Region

#Region "メンバー"
    ''' <summary>環境設定</summary>
    Private Setting As New clsFormViewSetting
#End Region

#Region "プロパティ"
    ''' <summary>テーブル定義書のタイトル</summary>
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    ''' <summary>呼び出し元EXE名</summary>
    Public Property ExeName() As String
        Get
            Return _ExeName
        End Get
        Set(ByVal Value As String)
            _ExeName = Value
        End Set
    End Property

    ''' <summary>iniパス</summary>
    Public Property iniPath() As String
        Get
            Return _iniPath
        End Get
        Set(ByVal Value As String)
            _iniPath = Value
        End Set
    End Property

    ''' <summary>テーブル名</summary>
    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal Value As String)
            _TableName = Value
        End Set
    End Property

    ''' <summary>テーブルコメント</summary>
    Public Property TableComment() As String
        Get
            Return _TableComment
        End Get
        Set(ByVal Value As String)
            _TableComment = Value
        End Set
    End Property

    ''' <summary>カラム名リスト</summary>
    Public Property ColumnName() As List(Of String)
        Get
            ' Entry i names grid column i. Make_Insert and Make_Excel use this list for their
            ' column headers even when the grid is headed by comments.
            Return _ColumnName
        End Get
        Set(ByVal Value As List(Of String))
            _ColumnName = Value
        End Set
    End Property

    ''' <summary>カラムコメントリスト</summary>
    Public Property ColumnCommnet() As List(Of String)
        Get
            Return _ColumnCommnet
        End Get
        Set(ByVal Value As List(Of String))
            _ColumnCommnet = Value
        End Set
    End Property

    ''' <summary>カラムデータタイプリスト</summary>
    Public Property ColumnDataType() As List(Of String)
        Get
            ' Make_Insert matches each entry exactly against the CHAR, VARCHAR2, NUMBER and DATE
            ' constants. Any other text, including NCHAR, NVARCHAR2 and TIMESTAMP, falls to Case
            ' Else and is written as a quoted string.
            Return _ColumnDataType
        End Get
        Set(ByVal Value As List(Of String))
            _ColumnDataType = Value
        End Set
    End Property

    ''' <summary>カラムデータフォーマットリスト</summary>
    Public Property ColumnFormat() As List(Of String)
        Get
            ' Read only for DATE columns, where the entry is placed verbatim as the second
            ' argument of TO_DATE.
            Return _ColumnFormat
        End Get
        Set(ByVal Value As List(Of String))
            _ColumnFormat = Value
        End Set
    End Property

    ''' <summary>グリッドデータ</summary>
    Public Property GridData() As List(Of String())
        Get
            ' Each array is one row, indexed by column position. Load reads as many entries from
            ' each array as the grid has columns, so shorter arrays raise an error there.
            Return _GridData
        End Get
        Set(ByVal Value As List(Of String()))
            _GridData = Value
        End Set
    End Property
#End Region

#Region "プライベイト メソッド"
    ''' <summary>
    ''' レコードデータロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtTableName.Text = _TableName
            txtTableComment.Text = _TableComment

            '環境設定読込
            Get_OptionSetting(Setting, _iniPath)

            'グリッド初期化
            With dgvData
                ' The grid is reset before columns are added, so the chosen header list alone
                ' decides the column count. Columns.Add uses the same string as both the column
                ' name and its header.
                .Init()

                If Setting.rdbTitleColumn Then
                    For Each ColumnName As String In _ColumnName
                        .Columns.Add(ColumnName, ColumnName)
                    Next
                Else
                    For Each ColumnCommnet As String In _ColumnCommnet
                        .Columns.Add(ColumnCommnet, ColumnCommnet)
                    Next
                End If

                If _GridData.Count > 0 Then
                    ' RowCount is set before the loop so that Item(x, y) exists for every cell.
                    ' For example, 2 rows and 3 columns make six assignments, from _GridData(0)(0)
                    ' to _GridData(1)(2).
                    .RowCount = _GridData.Count
                    For y As Integer = 0 To .RowCount - 1
                        For x As Integer = 0 To .ColumnCount - 1
                            .Item(x, y).Value = _GridData(y)(x)
                        Next
                    Next
                End If
            End With
        Catch ex As Exception
        Finally
            ' The cursor is reset here whether loading succeeds or throws.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "イベント"
    ''' <summary>
    ''' INSERT文出力押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsert.Click
        Try
            'データがない場合エラー
            If dgvData.RowCount = 0 Then
                ' An export needs at least one grid row; an empty grid is reported and the menu
                ' handler returns before the cursor changes.
                MessageBox.Show("データがありません。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The busy cursor stays set for the whole export, and the Finally block restores it
            ' even when Make_Insert throws.
            Me.Cursor = Cursors.AppStarting
            Make_Insert()
        Catch ex As System.Exception
            ' Within a Catch block, Err.Description holds the caught exception's message.
            MessageBox.Show("SQLファイルの出力に失敗しました。" & vbCrLf & Microsoft.VisualBasic.Err.Description, _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Excel出力押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExcel.Click
        Try
            'データがない場合エラー
            If dgvData.RowCount = 0 Then
                MessageBox.Show("データがありません。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Me.Cursor = Cursors.AppStarting
            Make_Excel()
        Catch ex As System.Exception
            MessageBox.Show("Excelファイルの出力に失敗しました。" & vbCrLf & Microsoft.VisualBasic.Err.Description, _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' オプション設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSetting.Click
        'オプション設定
        Try
            ' The shared Setting is passed in, so changes made in the dialog apply to the next
            ' export without reloading the ini.
            Call Me.Show_FormOption(Setting)
        Catch ex As Exception
            MessageBox.Show(ex.Message, _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "プライベイト メソッド"
    ''' <summary>
    ''' レコードデータ⇒INSERT文へ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Make_Insert()
        Dim sbSQL As New System.Text.StringBuilder
        ' The script starts with a comment banner holding the title and the caller's exe name, and
        ' then one INSERT line per row.
        sbSQL.AppendLine("-- ******************************************")
        sbSQL.AppendLine("--  " & _Title)
        sbSQL.AppendLine("--  Generated by " & _ExeName & " - Syreza")
        sbSQL.AppendLine("--  " & C_COMMENT_URL)
        sbSQL.AppendLine("-- ******************************************")

        For Each row As DataGridViewRow In dgvData.Rows
            Dim sbSQLdetail As New System.Text.StringBuilder
            ' Stays True only while every cell of the row is empty; a row with no values at all is
            ' dropped at the end of the loop.
            Dim bln_nonedata As Boolean = True
            sbSQLdetail.Append("INSERT INTO " & txtTableName.Text)

            'カラム選択チェックあり　＆　カラムありの場合追加
            If Setting.chkInsertColumnName AndAlso
               _ColumnName IsNot Nothing Then
                ' The column list is built from _ColumnName, not from the grid headers, so it
                ' holds real column names even when the grid shows comments. The Remove then drops
                ' the comma after the last name.
                sbSQLdetail.Append("(")
                For Each column As String In _ColumnName
                    sbSQLdetail.Append(column & ",")
                Next
                sbSQLdetail.Remove(sbSQLdetail.Length - 1, 1)
                sbSQLdetail.Append(")")
            End If

            sbSQLdetail.Append(" VALUES (")
            ' Trace: with table T, ID as NUMBER with value 1, NAME as VARCHAR2 with value it's,
            ' and DATE holding sysdate, the line becomes INSERT INTO T VALUES (1,'it''s',sysdate);
            For icolumn As Integer = 0 To dgvData.ColumnCount - 1
                'NULLの場合
                If IsNothingEx(row.Cells(icolumn).Value, "") = "" Then
                    sbSQLdetail.Append("NULL")
                Else
                    bln_nonedata = False
                    Select Case _ColumnDataType(icolumn)
                        Case C_TYPE_CHAR, C_TYPE_VARCHAR2
                            'シングルクォートでくくる
                            sbSQLdetail.Append("'" & Replace(IsNothingEx(row.Cells(icolumn).Value, ""), "'", "''") & "'")
                        Case C_TYPE_NUMBER
                            ' The cell text is written without quotes or checks, so it must
                            ' already be a valid numeric literal.
                            sbSQLdetail.Append(IsNothingEx(row.Cells(icolumn).Value, ""))
                        Case C_TYPE_DATE
                            ' UCase makes the match with SYSDATE ignore case; the cell text is
                            ' then written unchanged and unquoted.
                            If UCase(IsNothingEx(row.Cells(icolumn).Value, "")) = C_ORACLE_SYSDATE Then
                                sbSQLdetail.Append(IsNothingEx(row.Cells(icolumn).Value, ""))
                            Else
                                ' Single quotes are doubled inside the literal, while the format
                                ' from _ColumnFormat is inserted as is.
                                sbSQLdetail.Append("TO_DATE('" & Replace(IsNothingEx(row.Cells(icolumn).Value, ""), "'", "''") & "','" & _ColumnFormat(icolumn) & "')")
                            End If
                        Case Else
                            'シングルクォートでくくる
                            sbSQLdetail.Append("'" & Replace(IsNothingEx(row.Cells(icolumn).Value, ""), "'", "''") & "'")
                    End Select
                End If
                sbSQLdetail.Append(",")
            Next
            ' Drops the comma after the last value before the statement is closed.
            sbSQLdetail.Remove(sbSQLdetail.Length - 1, 1)
            sbSQLdetail.Append(");")

            If bln_nonedata = False Then
                sbSQL.AppendLine(sbSQLdetail.ToString)
            End If
        Next

        Dim strFileName As String = Get_OutputFileName(Setting.txtInsertFileName)
        ' An empty result from FS_CheckSaveFile ends the export before anything is written.
        strFileName = FS_CheckSaveFile(strFileName, "すべてのファイル|*.*")
        If strFileName = "" Then Exit Sub

        ' Passing False overwrites any existing file. Encoding.Default writes the text in the
        ' system's default code page.
        My.Computer.FileSystem.WriteAllText(strFileName, sbSQL.ToString, False, System.Text.Encoding.Default)

        'ファイル生成後起動
        Try
            Call Start_Shell(strFileName)
        Catch ex As Exception
            ' If Start_Shell throws, Notepad opens the written file instead.
            Call Process.Start("notepad.exe", strFileName)
        End Try

    End Sub

    ''' <summary>
    ''' レコードデータ⇒Excelファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Make_Excel()
        ' All four references start as Nothing so the Finally block can release them wherever a
        ' failure happens.
        Dim objXLS, objBooks, objRange, objSheets As Object
        objBooks = Nothing
        objSheets = Nothing
        objRange = Nothing
        objXLS = Nothing

        Try

            If Not XLS_Open_Add() Then
                Exit Sub
            End If

            'ブック作成(セットしないとセルの指定が出来ない)
            objBooks = xlBook.Worksheets
            ' The grid is exported to the first worksheet of the book opened by XLS_Open_Add.
            objSheets = objBooks.Item(1)

            ' The range is one row taller than the grid and as wide as it. For example, 5 rows and
            ' 3 columns give A1:C6. The Excel format "@" makes pasted values stay as text instead
            ' of being converted.
            objRange = objSheets.Range(objSheets.Cells(1, 1), objSheets.Cells(dgvData.RowCount + 1, dgvData.ColumnCount))
            objRange.NumberFormatLocal = "@"
            Call MRComObject(objRange)

            'クリップボードデータ取得
            '　⇒TextBoxEx部品を利用してExcelに貼り付け後元に戻すように変更。
            Dim sbData As New System.Text.StringBuilder

            'カラム名
            If Setting.chkExcelColumnName Then
                If _ColumnName IsNot Nothing Then
                    For Each column As String In _ColumnName
                        sbData.Append(column & vbTab)
                    Next
                    ' Trailing tab removed so each line has exactly one field per column.
                    sbData.Remove(sbData.Length - vbTab.Length, vbTab.Length)
                End If
                ' The line break is added even when the list is Nothing, which leaves a blank row
                ' in the sheet.
                sbData.AppendLine()
            End If

            'カラムコメント
            If Setting.chkExcelColumnCommnet Then
                If _ColumnCommnet IsNot Nothing Then
                    For Each comment As String In _ColumnCommnet
                        ' Line feeds are stripped so a comment spanning several lines stays within
                        ' one pasted row.
                        sbData.Append(Replace(comment, vbLf, "") & vbTab)
                    Next
                    sbData.Remove(sbData.Length - vbTab.Length, vbTab.Length)
                End If
                sbData.AppendLine()
            End If

            Dim dataflg As Boolean
            'データ
            For y As Integer = 0 To dgvData.RowCount - 1
                ' A row is skipped only when every cell is Nothing. This differs from Make_Insert,
                ' which also treats empty text as blank.
                dataflg = False
                'ブランクチェック
                For x As Integer = 0 To dgvData.ColumnCount - 1
                    If dgvData.Item(x, y).Value IsNot Nothing Then
                        dataflg = True
                        Exit For
                    End If
                Next

                If dataflg Then
                    For x As Integer = 0 To dgvData.ColumnCount - 1
                        ' A Nothing value joins as empty text, leaving an empty field between
                        ' tabs.
                        sbData.Append(dgvData.Item(x, y).Value & vbTab)
                    Next
                    sbData.Remove(sbData.Length - vbTab.Length, vbTab.Length)
                    sbData.AppendLine()
                End If
            Next

            ' The user's clipboard is saved before Clear and restored after the paste.
            ' It is restored also when the paste fails.
            Dim data As New ClipBoardEx
            data.Get_Data()
            Try
                Clipboard.Clear()
                'クリップボードイメージのコピーに失敗する場合がある
                If sbData.ToString <> "" Then
                    Clipboard.SetText(sbData.ToString)
                    objSheets.Paste()
                End If
            Finally
                data.Set_Data()
            End Try

            'セルを選択しておかないとクリップボードへの付加がいつまでたっても消えてくれない
            objSheets.Cells(1, 1).Select()

            'ファイル保存
            Dim strFileName As String = Get_OutputFileName(Setting.txtExcelFileName)

            ' The book is saved under the configured name in the output directory before Excel is
            ' made visible.
            xlBook.SaveAs(strFileName)

            'Visible化
            Call XLS_Visible_File(True)

            ' The sheet and book references are released before XLS_Dispose_App is called.
            Call MRComObject(objSheets)
            Call MRComObject(objBooks)
            XLS_Dispose_App()

        Finally

            Call MRComObject(objXLS)
            Call MRComObject(objRange)
            Call MRComObject(objSheets)
            Call MRComObject(objBooks)

        End Try

    End Sub

    ''' <summary>
    ''' ファイル名取得
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get_OutputFileName(ByVal sFileName As String) As String
        'ディレクトリ存在チェック
        If My.Computer.FileSystem.DirectoryExists(Setting.txtOutputDir) = False Then
            ' A missing output directory is replaced in the shared Setting itself, so later
            ' exports also use the startup path.
            Setting.txtOutputDir = Application.StartupPath
        End If

        'ファイル生成
        Dim strFileName As String = sFileName
        ' Example: template %T%_%C%.sql, table EMP and comment Staff give EMP_Staff.sql.
        strFileName = Replace(strFileName, C_FILE_TAB, txtTableName.Text)        '置換[テーブル名]
        strFileName = Replace(strFileName, C_FILE_COM, txtTableComment.Text)     '置換[コメント]

        '使われない文字を削除
        strFileName = Replace(strFileName, vbCr, "")    '改行削除
        strFileName = Replace(strFileName, vbLf, "")    '改行削除
        strFileName = Replace(strFileName, vbCrLf, "")  '改行削除
        strFileName = Replace(strFileName, vbTab, "")   'TAB削除

        ' The cleaned name is joined to the output directory, which the check above guarantees
        ' exists.
        Get_OutputFileName = My.Computer.FileSystem.CombinePath(Setting.txtOutputDir, strFileName)
    End Function

    ''' <summary>
    ''' 環境設定表示
    ''' </summary>
    ''' <param name="clsSetting">設定クラス</param>
    ''' <remarks></remarks>
    Private Sub Show_FormOption(Optional ByRef clsSetting As Object = Nothing)
        Dim frmOption As New FormViewOption
        With frmOption
            ' The option form works on the caller's settings object; UpdateValues is read after
            ' the modal dialog closes and decides whether the ini is rewritten.
            .clsSetting = clsSetting
            .Text = "環境設定"
            .ShowDialog()
            '更新した場合
            If .UpdateValues Then
                Call Set_OptionSetting(clsSetting, _iniPath)
            End If

            ' A form shown with ShowDialog is not disposed on close, so it is released here.
            .Dispose()
        End With
    End Sub
#End Region


#Region "プライベイト変数"
    ''' <summary>テーブル定義書のタイトル</summary>
    Private _Title As String
    ''' <summary>呼び出し元EXE名</summary>
    Private _ExeName As String
    ''' <summary>iniパス</summary>
    Private _iniPath As String
    ''' <summary>テーブル名</summary>
    Private _TableName As String
    ''' <summary>テーブルコメント</summary>
    Private _TableComment As String
    ''' <summary>カラム名リスト</summary>
    Private _ColumnName As List(Of String)
    ''' <summary>カラムコメントリスト</summary>
    Private _ColumnCommnet As List(Of String)
    ''' <summary>カラムデータタイプリスト</summary>
    Private _ColumnDataType As List(Of String)
    ''' <summary>カラムデータフォーマットリスト</summary>
    Private _ColumnFormat As List(Of String)
    ''' <summary>グリッドデータ</summary>
    Private _GridData As List(Of String())
#End Region


    ''' <summary>
    ''' Placeholders in the configured file name templates. Get_OutputFileName replaces them with
    ''' the table name and comment text boxes.
    ''' </summary>
    Private Const C_FILE_TAB As String = "%T%"  'テーブル名
    Private Const C_FILE_COM As String = "%C%"  'コメント
End Class
