' Reads Oracle data-dictionary metadata through a late-bound ADO connection using the MSDAORA
' provider; Option Strict Off lets the Object-typed ADO members be called this way. Oracle_Connect
' creates and opens the connection object, which the caller passes to each query function and
' finally to Oracle_Disconnect. Each query function builds its SQL as text, runs it through
' Oracle_ExecuteSQL, walks the recordset until EOF and copies fields into OracleTables or
' OracleTableInfo objects, returning False instead of throwing. Oracle_GetTableInfo makes two
' passes: first the columns, then the primary-key positions, which it writes onto column entries
' found with Get_TableInfo.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Runtime.InteropServices
Imports Syreza

Module mdlOracle
    Public Const C_ORA_ORACLE As String = "Oracle"        'レジストリの「Oracle」キーを指定
    Public Const C_ORA_PATH As String = "PATH"            'レジストリの「PATH」キーを指定
    Public Const C_ORA_PLUS_EXE As String = "sqlplus.exe" 'sqlplus実行モジュール名
    Public Const C_ORA_PLUSW_EXE As String = "sqlplusw.exe" 'sqlplusw実行モジュール名
    Public Const C_ORA_ROADER_EXE As String = "sqlldr.exe" 'sqlloader実行モジュール名

    ''' <summary>
    ''' Type names as they appear in DATA_TYPE of USER_TAB_COLUMNS; Oracle_GetTableInfo compares
    ''' against C_TYPE_DATE to blank the length of DATE columns.
    ''' </summary>
    Public Const C_TYPE_CHAR As String = "CHAR"
    Public Const C_TYPE_VARCHAR2 As String = "VARCHAR2"
    Public Const C_TYPE_NUMBER As String = "NUMBER"
    Public Const C_TYPE_DATE As String = "DATE"
    Public Const C_TYPE_NCHAR As String = "NCHAR"
    Public Const C_TYPE_NVARCHAR2 As String = "NVARCHAR2"
    Public Const C_TYPE_TIMESTAMP As String = "TIMESTAMP"

    Public Const C_ORA_SYSDATE As String = "SYSDATE"
    '-----------------------------------
    'Oracle接続エラーMessage表示
    '-----------------------------------
    Private Const C_ORA_ERROR As String = "Oracle接続エラー"

#Region "SQL文の実行"
    '-----------------------------------
    'SQL文の実行
    'param[in]oOracleDB  = Oracle接続オブジェクト
    'param[in]sSql  = SQL文
    'param[out]oOracle  = SQL実行オブジェクト
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_ExecuteSQL(ByVal oOracleDB As Object, ByVal sSql As String, ByRef oOracle As Object) As Boolean
        Try
            ' Execute is late-bound on the ADO Connection; for a SELECT it returns a recordset the
            ' caller must walk and Close. When it throws, oOracle is not assigned and keeps the
            ' caller's value.
            oOracle = oOracleDB.Execute(sSql)

            Return True
        Catch oExcept As Exception
            ' The error is shown to the user here, so callers only check the Boolean and add no
            ' message of their own.
            Call Show_Message(oExcept.Message, C_ORA_ERROR, MessageBoxIcon.Error)

            Return False
        End Try
    End Function
#End Region

#Region "接続処理"
    '-----------------------------------
    'Oracle接続処理
    'param[in/out]oOracleDB  = Oracle接続オブジェクト
    'param[in]sUser  = ログインユーザー
    'param[in]sPass  = ログインパスワード
    'param[in]sHost  = TNS Name
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_Connect(ByRef oOracleDB As Object, ByVal sUser As String, _
                            ByVal sPass As String, ByVal sHost As String) As Boolean

        Try
            ' Created by ProgID, so ADO must be registered on the machine; the ByRef parameter
            ' hands the new object back to the caller.
            oOracleDB = CreateObject("ADODB.Connection")

            oOracleDB.Provider = "MSDAORA"

            oOracleDB.Open(sHost, sUser, sPass)

            oOracleDB.CursorLocation = 3  ' クライアント・サイドのカーソルを指定

            Return True
        Catch oExcept As Exception
            Call MessageBox.Show(oExcept.Message, C_ORA_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' oOracleDB is ByRef here and in MRComObject, so a failed connect leaves the caller's
            ' variable as Nothing rather than a half-opened object.
            Call MRComObject(oOracleDB)

            Return False
        End Try
    End Function
#End Region

#Region "切断処理"
    '-----------------------------------
    'Oracle切断処理
    'param[in]oOracleDB  = Oracle接続オブジェクト
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_Disconnect(ByVal oOracleDB As Object) As Boolean
        Try
            ' Nothing is accepted, so this still returns True after a failed Oracle_Connect.
            If oOracleDB IsNot Nothing Then
                oOracleDB.Close()
            End If
            Return True
        Catch oExcept As Exception
            Return False
        Finally
            ' Runs whether Close succeeded or threw, so the COM object is released either way; the
            ' parameter is ByVal, so only this local reference is cleared, not the caller's
            ' variable.
            Call MRComObject(oOracleDB)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Chooses the OBJECT_TYPE filter added in Oracle_GetObject.
    ''' </summary>
    Public Enum ObjectType
        Table
        View
    End Enum

#Region "オブジェクト取得"
    '-----------------------------------
    'Oracleオブジェクト情報の取得
    'param[in]oOracleDB  = Oracle接続オブジェクト
    'param[in]sUser  = ログインユーザー
    'param[in]iObjectType  = オブジェクト種別
    'param[in]lTable  = DB_TABLES
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_GetObject(ByVal oOracleDB As Object, ByVal sUser As String, _
        ByVal iObjectType As ObjectType, _
        ByRef lTable As List(Of OracleTables)) As Boolean

        Dim oOracle As Object
        Dim sSql As StringBuilder
        Dim oNewTable As OracleTables

        Try
            sSql = New StringBuilder
            'SQLバインド
            sSql.Append("SELECT ")
            ' When SUBOBJECT_NAME is set the name becomes OBJECT_NAME.SUBOBJECT_NAME, e.g. T.P1;
            ' when it is NULL only OBJECT_NAME is returned.
            sSql.Append("         T1.OBJECT_NAME || DECODE(SUBOBJECT_NAME , NULL, NULL, '.' || SUBOBJECT_NAME) AS OBJECT_NAME ")
            ' A missing comment comes back as a single space instead of NULL.
            sSql.Append(",        NVL(T2.COMMENTS,' ') AS COMMENTS ")
            sSql.Append("FROM     ALL_OBJECTS T1 , USER_TAB_COMMENTS T2 ")

            ' Single quotes are doubled so the user name stays inside the SQL literal. It is compared
            ' whole and upper-cased, as Oracle stores an unquoted user name, so an _ is no wildcard.
            sSql.Append("WHERE    T1.OWNER = '" & UCase(Replace(sUser, "'", "''")) & "' ")
            ' Any other value adds no type filter, so every object type of that owner would be
            ' listed.
            Select Case iObjectType
                Case ObjectType.Table
                    sSql.Append("AND      T1.OBJECT_TYPE = 'TABLE' ")
                Case ObjectType.View
                    sSql.Append("AND      T1.OBJECT_TYPE = 'VIEW' ")
            End Select
            ' (+) makes this an Oracle outer join, so objects with no row in USER_TAB_COMMENTS are
            ' still returned; the comment is matched by name only.
            sSql.Append("AND      T2.TABLE_NAME(+) = T1.OBJECT_NAME ")
            ' Dropped objects kept in the recycle bin have names beginning BIN$, so they are left
            ' out of the list.
            sSql.Append("AND      T1.OBJECT_NAME NOT LIKE 'BIN$%' ")

            sSql.Append("ORDER BY OBJECT_NAME ")

            ' Cleared first because Oracle_ExecuteSQL leaves it untouched when it fails.
            oOracle = Nothing
            If Oracle_ExecuteSQL(oOracleDB, sSql.ToString, oOracle) = False Then
                Return False
            End If

            ' Rows are appended without clearing lTable, so results add to whatever the list
            ' already holds; a Nothing list raises inside the Try and the function returns False.
            While oOracle.EOF = False
                oNewTable = New OracleTables

                oNewTable.Name = IsNothingEx(oOracle.Fields("OBJECT_NAME").Value, "")
                oNewTable.Comment = IsNothingEx(oOracle.Fields("COMMENTS").Value, "")
                lTable.Add(oNewTable)
                oOracle.MoveNext()
            End While

            oOracle.Close()

            Return True
        Catch oExcept As Exception
            Return False
        End Try
    End Function
#End Region

#Region "テーブル構造情報の取得"
    '-----------------------------------
    'Oracleテーブル構造情報の取得
    'param[in]oOracleDB  = Oracle接続オブジェクト
    'param[in]sTableName  = テーブル名
    'param[in/out]lhTableInfo  = Oracleテーブル構造情報オブジェクト
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_GetTableInfo(ByVal oOracleDB As Object, ByVal sTableName As String, ByRef lhTableInfo As List(Of OracleTableInfo)) As Boolean
        Dim oOracle As Object = Nothing
        Dim sSql As StringBuilder
        Dim iCount As Integer
        Dim oNewItem As OracleTableInfo

        Try
            sSql = New StringBuilder
            ' Cleared before querying, so after a False return the list may be empty or hold only
            ' the columns read before the failure.
            lhTableInfo.Clear()

            sSql.Append("SELECT ")
            sSql.Append("      T1.TABLE_NAME  AS TABLENAME ")
            sSql.Append(",     T1.COLUMN_NAME AS COLUMNNAME ")
            sSql.Append(",     T1.DATA_TYPE AS DATATYPE ")
            ' LEN trace: NUMBER(10,2) gives '10,2'; NUMBER with no precision gives NULL;
            ' VARCHAR2(20) has no precision, so NVL falls back to DATA_LENGTH and gives 20.
            sSql.Append(",     DECODE(T1.DATA_TYPE,'NUMBER' ")
            sSql.Append("     ,DECODE(T1.DATA_PRECISION, NULL, NULL , T1.DATA_PRECISION  || ',' || T1.DATA_SCALE )")
            sSql.Append("     ,NVL(T1.DATA_PRECISION, T1.DATA_LENGTH)) AS LEN ")
            sSql.Append(",     T1.NULLABLE AS NOTNULL ")
            sSql.Append(",     T1.DATA_DEFAULT AS DEF ")
            sSql.Append(",     T2.COMMENTS AS COMMENTS ")
            sSql.Append("FROM  USER_TAB_COLUMNS T1 ")
            sSql.Append(",     USER_COL_COMMENTS T2 ")
            ' The table name is matched exactly, not upper-cased, so it must be passed as it is
            ' stored in the dictionary.
            sSql.Append("WHERE     T1.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "' ")
            sSql.Append("AND   T2.TABLE_NAME = T1.TABLE_NAME ")
            sSql.Append("AND   T1.COLUMN_NAME = T2.COLUMN_NAME ")
            sSql.Append("ORDER BY  T1.COLUMN_ID ")

            If Oracle_ExecuteSQL(oOracleDB, sSql.ToString(), oOracle) = False Then
                Return False
            End If

            ' No rows means the table was not found, which is reported as False rather than as an
            ' empty success.
            If oOracle.EOF Then
                oOracle.Close()
                oOracle = Nothing
                Return False
            End If

            iCount = 1
            While oOracle.EOF = False
                oNewItem = New OracleTableInfo
                ' No counts from 1 in COLUMN_ID order, e.g. the third column gets 3.
                oNewItem.No = iCount
                oNewItem.TableName = IsNothingEx(oOracle.Fields("TableName").Value, "")
                oNewItem.ColumnName = IsNothingEx(oOracle.Fields("ColumnName").Value, "")
                oNewItem.Data_Type = IsNothingEx(oOracle.Fields("DataType").Value, "")
                ' Whatever the query returned as LEN for a DATE column is discarded in favour of
                ' an empty length.
                If oNewItem.Data_Type = C_TYPE_DATE Then
                    oNewItem.Data_Length = ""
                Else
                    oNewItem.Data_Length = IsNothingEx(oOracle.Fields("Len").Value, "")
                End If
                ' NULLABLE is 'N' for NOT NULL columns, so 'N' sets NotNULL to True; 'Y' or any
                ' other value gives False.
                If IsNothingEx(oOracle.Fields("NOTNULL").Value, "") = "N" Then
                    oNewItem.NotNULL = True
                Else
                    oNewItem.NotNULL = False
                End If
                oNewItem.Data_Default = IsNothingEx(oOracle.Fields("DEF").Value, "")
                oNewItem.Comments = IsNothingEx(oOracle.Fields("COMMENTS").Value, "")
                lhTableInfo.Add(oNewItem)
                oNewItem = Nothing
                oOracle.MoveNext()
                iCount = iCount + 1
            End While

            oOracle.Close()
            oOracle = Nothing

            '// 主キー取得(複数)
            sSql = New StringBuilder
            ' Second pass: primary-key columns with their POSITION in the key, e.g. a key on (ID,
            ' SEQ) gives ID 1 and SEQ 2.
            sSql.Append(" SELECT ")
            sSql.Append("      T4.COLUMN_NAME as CN ")
            sSql.Append(" ,    T4.POSITION    as PK ")   '主キーが2つ以上ある場合、主キーの並び順
            sSql.Append(" FROM     USER_CONS_COLUMNS T4 ")
            sSql.Append("     ,    USER_CONSTRAINTS T3 ")
            sSql.Append(" WHERE    T4.CONSTRAINT_NAME = T3.CONSTRAINT_NAME ")
            sSql.Append(" AND  T3.CONSTRAINT_TYPE = 'P' ")
            sSql.Append(" AND  T4.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "'")

            If Oracle_ExecuteSQL(oOracleDB, sSql.ToString(), oOracle) = False Then
                Return False
            End If

            If Not oOracle.EOF Then
                While oOracle.EOF = False
                    Dim nWork As OracleTableInfo = Nothing
                    ' Looks up the entry built in the first pass; a key column not found there is
                    ' skipped, and columns outside the key keep whatever PrimaryKey value
                    ' OracleTableInfo starts with.
                    nWork = Get_TableInfo(lhTableInfo, sTableName, IsNothingEx(oOracle.Fields("CN").Value, ""))
                    If nWork IsNot Nothing Then
                        nWork.PrimaryKey = IsNothingEx(oOracle.Fields("PK").Value, "")
                    End If
                    nWork = Nothing
                    oOracle.MoveNext()
                End While
            End If


            oOracle.Close()
            oOracle = Nothing

            Return True

        Catch oExcept As Exception
            Return False
        Finally
            ' Closes a recordset left open by an exception; on the normal path oOracle is already
            ' Nothing here, so Close is not called twice.
            If oOracle IsNot Nothing Then
                oOracle.Close()
                oOracle = Nothing
            End If
        End Try
    End Function
#End Region

#Region "テーブルカラム名情報取得"
    '-----------------------------------
    'Oracleテーブル構造情報の取得
    'param[in]oOracleDB  = Oracle接続オブジェクト
    'param[in]sTableName  = テーブル名
    'param[in/out]lColumn  = カラム名
    '戻り値 True:正常終了 False:異常終了
    '-----------------------------------
    Public Function Oracle_GetTableColumn(ByVal oOracleDB As Object, ByVal sTableName As String, ByRef lColumn As List(Of String)) As Boolean
        Dim oOracle As Object = Nothing
        Dim sSql As StringBuilder

        Try
            sSql = New StringBuilder
            lColumn.Clear()

            sSql.Append("SELECT ")
            sSql.Append("      T1.COLUMN_NAME AS COLUMNNAME ")
            sSql.Append("FROM  USER_TAB_COLUMNS T1 ")
            sSql.Append("WHERE     T1.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "' ")
            sSql.Append("ORDER BY  T1.COLUMN_ID ")

            If Oracle_ExecuteSQL(oOracleDB, sSql.ToString(), oOracle) = False Then
                Return False
            End If

            ' An unknown table name yields no rows and is reported as False.
            If oOracle.EOF Then
                oOracle.Close()
                oOracle = Nothing
                Return False
            End If

            While oOracle.EOF = False
                lColumn.Add(IsNothingEx(oOracle.Fields("COLUMNNAME").Value, ""))
                oOracle.MoveNext()
            End While

            oOracle.Close()
            oOracle = Nothing

            Return True
        Catch oExcept As Exception
            Return False
        Finally
            If oOracle IsNot Nothing Then
                oOracle.Close()
                oOracle = Nothing
            End If
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Linear search returning the first entry whose table and column names both equal the
    ''' arguments, or Nothing when none matches; And evaluates both comparisons for every entry.
    ''' </summary>
    Public Function Get_TableInfo(ByVal lhTableInfo As List(Of OracleTableInfo), ByVal sTable As String, ByVal sColumn As String) As OracleTableInfo
        Dim nData As OracleTableInfo = Nothing
        For Each data As OracleTableInfo In lhTableInfo
            If data.TableName = sTable And data.ColumnName = sColumn Then
                nData = data
                Exit For
            End If
        Next
        Return nData
    End Function

    '参照を解放
    Private Sub MRComObject(ByRef oCom As Object)
        Dim iWork As Integer
        Try
            ' Nothing and non-COM objects are not released, only cleared in Finally.
            If Not oCom Is Nothing Then
                If Marshal.IsComObject(oCom) Then
                    ' ReleaseComObject returns the wrapper's remaining reference count, so looping
                    ' until it reaches zero drops every reference this process holds, not just
                    ' one.
                    Do
                        iWork = Marshal.ReleaseComObject(oCom)
                    Loop Until iWork <= 0
                End If
            End If

        Catch
        Finally
            ' Runs even after a swallowed error; because oCom is ByRef, the variable passed in
            ' becomes Nothing, and so does the caller's own when it was passed ByRef all the way
            ' down.
            oCom = Nothing
        End Try
    End Sub
End Module
