''' --------------------------------------------------------------------------------
''' <summary>
'''     クラス																	</summary>
''' --------------------------------------------------------------------------------
Public Class clsFormViewSetting

#Region " コンストラクタ "
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     コンストラクタ											</summary>
	''' --------------------------------------------------------------------------------
	Public Sub New()

	End Sub
#End Region

#Region " 定数定義 "
	'FILENAMEの%T%,%C%をファイルメント（テーブル名/カラム名）に変換する場合に使用
	Private Const C_FILE_TAB As String = "%T%"
	''' <summary>
	''' Both placeholders appear only in the default file-name templates below; this class stores
	''' them as literal text and never replaces them.
	''' </summary>
	Private Const C_FILE_COM As String = "%C%"

#End Region
#Region " 変数定義 "
	''' <summary>
	''' The constructor is empty, so these initializers are the defaults of every new instance: all
	''' three check options on, the first title option on and the second off.
	''' </summary>
	Private _chkInsertColumnName As Boolean = True
	Private _chkExcelColumnName As Boolean = True
	Private _chkExcelColumnCommnet As Boolean = True
	''' <summary>
	''' Defaults to "INSERT_%T%_%C%.sql", a template that still holds the two placeholder tokens.
	''' </summary>
	Private _txtInsertFileName As String = "INSERT_" & C_FILE_TAB & "_" & C_FILE_COM & ".sql"
	''' <summary>
	''' Defaults to "%T%_%C%.xls"; unlike the INSERT template it has no prefix.
	''' </summary>
	Private _txtExcelFileName As String = C_FILE_TAB & "_" & C_FILE_COM & ".xls"
	''' <summary>
	''' Defaults to the root of drive C; nothing here checks that the folder exists or that the
	''' value ends with a separator.
	''' </summary>
	Private _txtOutputDir As String = "C:\"
	''' <summary>
	''' These two flags act as a pair of choices, yet no code here keeps them exclusive: setting one
	''' never clears the other, so both can be true or both false.
	''' </summary>
	Private _rdbTitleColumn As Boolean = True
	Private _rdbTitleComment As Boolean = False

#End Region

#Region " パブリックプロパティ "
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR ＠プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property chkInsertColumnName() As Boolean
		Get
			Return _chkInsertColumnName
		End Get
		Set(ByVal value As Boolean)
			_chkInsertColumnName = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR Exelファイルのカラム名を出力　プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property chkExcelColumnName() As Boolean
		Get
			Return _chkExcelColumnName
		End Get
		Set(ByVal value As Boolean)
			_chkExcelColumnName = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR Exelファイルのコメントを出力　プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property chkExcelColumnCommnet() As Boolean
		Get
			Return _chkExcelColumnCommnet
		End Get
		Set(ByVal value As Boolean)
			_chkExcelColumnCommnet = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR 	出力先ディレクトリ　プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property txtOutputDir() As String
		Get
			Return _txtOutputDir
		End Get
		Set(ByVal value As String)
			' Any string is stored as given, including an empty string or Nothing, and is read
			' back unchanged.
			_txtOutputDir = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR 	INSERT ファイル名		　プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property txtInsertFileName() As String
		Get
			Return _txtInsertFileName
		End Get
		Set(ByVal value As String)
			' The template is kept as given, so a value without %T% or %C% is accepted.
			_txtInsertFileName = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR 	Exel ファイル名		　プロパティ		</summary>
	''' --------------------------------------------------------------------------------
	Public Property txtExcelFileName() As String
		Get
			Return _txtExcelFileName
		End Get
		Set(ByVal value As String)
			' No check is made on the extension, so a name not ending in .xls is stored as is.
			_txtExcelFileName = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR Exelファイルのカラム名をカラム名か物理名か選択する		
	'''     　プロパティ															</summary>
	''' --------------------------------------------------------------------------------
	Public Property rdbTitleColumn() As Boolean
		Get
			Return _rdbTitleColumn
		End Get
		Set(ByVal value As Boolean)
			' Setting this flag leaves _rdbTitleComment untouched, so a caller switching options
			' must set both properties.
			_rdbTitleColumn = value
		End Set
	End Property
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     ACCESSOR Exelファイルのカラム名をカラム名か物理名か選択する
	'''     　プロパティ															</summary>
	''' --------------------------------------------------------------------------------
	Public Property rdbTitleComment() As Boolean
		Get
			Return _rdbTitleComment
		End Get
		Set(ByVal value As Boolean)
			' As with rdbTitleColumn, only this one field changes here.
			_rdbTitleComment = value
		End Set
	End Property
#End Region

End Class
