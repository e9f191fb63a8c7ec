' Reads schema metadata from an Oracle database through late-bound ADO: it connects and
' disconnects, lists a user's tables or views with their comments, and reads the columns of one
' table. Oracle_Connect creates the connection object that every other call takes as its first
' argument. Oracle_Disconnect closes that object and releases it, so the two calls bracket all the
' others. Each query is built as SQL text, run through Oracle_ExecuteSQL, and read row by row from
' the returned recordset into the caller's list. Oracle_GetTableInfo then runs a second query for
' primary key columns and uses Get_TableInfo to mark matching entries in the list its first query
' filled. Failures come back as False, and only connection and execution errors show a message
' box.
Option Explicit On

Imports System.Text

Public Module mdlOracle

#Region "定数・変数"
#Region "定数"
    Public Const C_ORA_ORACLE As String = "Oracle"
    Public Const C_ORA_PATH As String = "PATH"
    Public Const C_ORA_PLUS_EXE As String = "sqlplus.exe"
    Public Const C_ORA_PLUSW_EXE As String = "sqlplusw.exe"
    Public Const C_ORA_ROADER_EXE As String = "sqlldr.exe"
    Public Enum ObjectType
        Table ' テーブルオブジェクト
        View  ' ビュー
    End Enum
    ' カラムタイプ
    Public Const C_TYPE_CHAR As String = "CHAR"
    Public Const C_TYPE_VARCHAR2 As String = "VARCHAR2"
    Public Const C_TYPE_NUMBER As String = "NUMBER"
    ''' <summary>
    ''' Oracle_GetTableInfo compares each column's type with this value so that DATE columns get an
    ''' empty length.
    ''' </summary>
    Public Const C_TYPE_DATE As String = "DATE"
    Public Const C_TYPE_NCHAR As String = "NCHAR"
    Public Const C_TYPE_NVARCHAR2 As String = "NVARCHAR2"
    Public Const C_TYPE_TIMESTAMP As String = "TIMESTAMP"

    Public Const C_ORA_SYSDATE As String = "SYSDATE"


    ''' <summary>
    ''' Title of the message boxes shown when connecting or running SQL fails.
    ''' </summary>
    Private Const C_ORA_ERROR As String = "Oracle接続エラー"
#End Region
#End Region

#Region "Oracle接続処理"
    ''' <summary>
    ''' Oracle_ExecuteSQL
    ''' </summary>
    Public Function Oracle_ExecuteSQL(ByVal oOracleDB As Object, ByVal sSql As String _
                                    , ByRef oOracle As Object) As Boolean

        ' On success oOracle receives what Connection.Execute returns, which the callers read as a
        ' recordset. On an exception oOracle is left unchanged, the message is shown, and the
        ' function falls through to return False.
        Try

            oOracle = oOracleDB.Execute(sSql)

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, C_ORA_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' OracleDB接続処理
    ''' </summary>
    Public Function Oracle_Connect(ByRef oOracleDB As Object _
                                        , ByVal sUser As String _
                                        , ByVal sPass As String _
                                        , ByVal sHost As String) As Boolean
        Try

            ' The connection is created late-bound, so every member call on it is resolved at run
            ' time.
            oOracleDB = CreateObject("ADODB.Connection")
            ' MSDAORA selects the OLE DB provider for Oracle; the provider has to be set before
            ' Open.
            oOracleDB.Provider = "MSDAORA"
            ' sHost goes in as the connection string argument, while user and password are passed
            ' as Open's separate user ID and password arguments.
            oOracleDB.Open(sHost, sUser, sPass)
            oOracleDB.CursorLocation = 3 ' adUseClient

            Return True

        Catch ex As Exception
            '   例外が発生した時の処理
            MessageBox.Show(ex.Message, C_ORA_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' コネクション解放
            MRComObject(oOracleDB)
            ' Because oOracleDB is ByRef here and in MRComObject, the caller's variable is already
            ' Nothing when False is returned.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' OracleDB切断
    ''' </summary>
    Public Function Oracle_Disconnect(ByVal oOracleDB As Object) As Boolean

        ' Close is skipped for Nothing, and MRComObject also ignores Nothing. If Close throws, the
        ' function returns False, but Finally still releases the object.
        Try

            If oOracleDB IsNot Nothing Then
                oOracleDB.Close()
            End If
            Return True

        Catch ex As Exception

            Return False

        Finally
            ' コネクション解放
            MRComObject(oOracleDB)
        End Try
    End Function

    ''' <summary>
    ''' 指定ユーザーのここのデータを取得する
    ''' </summary>
    ''' <param name="oOracleDB">オラクルオブジェクト</param>
    ''' <param name="sUser">オーナー</param>
    ''' <param name="iObjectType">取得したオブジェクト種別</param>
    Public Function Oracle_GetObject(ByVal oOracleDB As Object _
                                        , ByVal sUser As String _
                                        , ByVal iObjectType As ObjectType _
                                        , ByRef lTable As List(Of OracleTables)) As Boolean

        Dim oADO As Object
        Dim sSQL As StringBuilder
        Dim odtoOracleTables As OracleTables
        Try

            ' lTable must be an existing list; rows are appended to it without clearing it first.
            sSQL = New StringBuilder
            sSQL.Append("SELECT ")
            ' A row with a subobject gets its name and subobject joined by a dot, and other rows
            ' keep the bare name; ORDER BY sorts on this combined alias.
            sSQL.Append("         T1.OBJECT_NAME || DECODE(SUBOBJECT_NAME , NULL, NULL, '.' || SUBOBJECT_NAME) AS OBJECT_NAME ")
            ' An object without a comment gets a single space rather than NULL.
            sSQL.Append(",        NVL(T2.COMMENTS,' ') AS COMMENTS ")
            ' The comments are the owner's, not the connected user's.
            sSQL.Append("FROM     ALL_OBJECTS T1 , ALL_TAB_COMMENTS T2 ")
            ' Quotes in the owner are doubled. The owner is compared whole and upper-cased, as
            ' Oracle stores an unquoted user name, so an _ in it is no wildcard.
            sSQL.Append("WHERE    T1.OWNER = '" & UCase(Replace(sUser, "'", "''")) & "' ")
            Select Case iObjectType
                Case ObjectType.Table
                    sSQL.Append("AND      T1.OBJECT_TYPE = 'TABLE' ")
                Case ObjectType.View
                    sSQL.Append("AND      T1.OBJECT_TYPE = 'VIEW' ")
            End Select
            ' The (+) outer join keeps objects that have no row in ALL_TAB_COMMENTS.
            sSQL.Append("AND      T2.OWNER(+) = T1.OWNER ")
            sSQL.Append("AND      T2.TABLE_NAME(+) = T1.OBJECT_NAME ")
            ' Leaves out dropped objects in the recycle bin, whose names begin with BIN$; in LIKE,
            ' $ is a plain character.
            sSQL.Append("AND      T1.OBJECT_NAME NOT LIKE 'BIN$%' ")
            sSQL.Append("ORDER BY OBJECT_NAME ")
            oADO = Nothing

            ' On failure Exit Try leaves the block and the function ends without a Return, so it
            ' yields False.
            If Oracle_ExecuteSQL(oOracleDB _
                                , sSQL.ToString _
                                , oADO) = False Then
                Exit Try
            End If

            Do Until oADO.EOF

                odtoOracleTables = New OracleTables
                With odtoOracleTables
                    .Name = IsNothingEx(oADO.Fields("OBJECT_NAME").Value, "")
                    .Comment = IsNothingEx(oADO.Fields("COMMENTS").Value, "")
                End With

                lTable.Add(odtoOracleTables)
                oADO.MoveNext()
            Loop

            oADO.Close()


            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' ORACLEテーブルデータ取得
    ''' </summary>
    ''' <param name="oOracleDB">オラクルオブジェクト</param>
    ''' <param name="sTableName">テーブル名称</param>
    ''' <param name="lhTableInfo">データハッシュテーブル</param>
    Public Function Oracle_GetTableInfo(ByVal oOracleDB As Object _
                                        , ByVal sTableName As String _
                                        , ByRef lhTableInfo As List(Of OracleTableInfo)) As Boolean

        Dim oADO As Object
        Dim sSQL As Text.StringBuilder
        Dim iCnt As Integer
        Dim odtoTableInfo As OracleTableInfo

        Dim odtoPKTableInfo As OracleTableInfo


        oADO = Nothing
        Try

            sSQL = New Text.StringBuilder
            ' Clearing first means the list only ever holds this call's rows, even when the
            ' function returns False partway.
            lhTableInfo.Clear()

            sSQL.Append("SELECT ")
            sSQL.Append("      T1.TABLE_NAME  AS TABLENAME ")
            sSQL.Append(",     T1.COLUMN_NAME AS COLUMNNAME ")
            sSQL.Append(",     T1.DATA_TYPE AS DATATYPE ")
            ' For NUMBER with a precision, LEN is precision comma scale, so NUMBER(10) gives
            ' "10,0"; NUMBER without a precision gives NULL. Other types use DATA_PRECISION when
            ' set and DATA_LENGTH otherwise, so VARCHAR2(20) gives "20".
            sSQL.Append(",     DECODE(T1.DATA_TYPE,'NUMBER' ")
            sSQL.Append("     ,DECODE(T1.DATA_PRECISION, NULL, NULL , T1.DATA_PRECISION  || ',' || T1.DATA_SCALE )")
            sSQL.Append("     ,NVL(T1.DATA_PRECISION, T1.DATA_LENGTH)) AS LEN ")
            sSQL.Append(",     T1.NULLABLE AS NOTNULL ")
            sSQL.Append(",     T1.DATA_DEFAULT AS DEF ")
            sSQL.Append(",     T2.COMMENTS AS COMMENTS ")
            ' The USER_ views limit this to the connected user's own tables, and the name is
            ' matched exactly, so it must be in the case Oracle stores.
            sSQL.Append("FROM  USER_TAB_COLUMNS T1 ")
            sSQL.Append(",     USER_COL_COMMENTS T2 ")
            sSQL.Append("WHERE     T1.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "' ")
            ' This is an inner join, so only columns that have a row in USER_COL_COMMENTS are
            ' returned.
            sSQL.Append("AND   T2.TABLE_NAME = T1.TABLE_NAME ")
            sSQL.Append("AND   T1.COLUMN_NAME = T2.COLUMN_NAME ")
            sSQL.Append("ORDER BY  T1.COLUMN_ID ")
            If Oracle_ExecuteSQL(oOracleDB _
                              , sSQL.ToString _
                              , oADO) = False Then
                Exit Try
            End If

            ' If no columns are found, for example because of a wrong name or case, the recordset
            ' is closed and the call ends with False and an empty list.
            If oADO.EOF = True Then
                oADO.Close()
                oADO = Nothing
                Exit Try
            End If

            ' No is the 1-based position in COLUMN_ID order, so the third column read gets 3.
            iCnt = 1
            Do Until oADO.EOF

                odtoTableInfo = New OracleTableInfo
                With odtoTableInfo
                    .No = iCnt
                    ' Fields are looked up against the upper-case aliases above; ADO matches field
                    ' names without regard to case.
                    .TableName = IsNothingEx(oADO.Fields("TableName").Value, "")
                    .ColumnName = IsNothingEx(oADO.Fields("ColumnName").Value, "")
                    .Data_Type = IsNothingEx(oADO.Fields("DataType").Value, "")
                    If .Data_Type = C_TYPE_DATE Then
                        .Data_Length = ""
                    Else
                        .Data_Length = IsNothingEx(oADO.Fields("Len").Value, "")
                    End If
                    ' NULLABLE is 'N' for a column declared NOT NULL, so only that value sets
                    ' NotNULL.
                    If IsNothingEx(oADO.Fields("NOTNULL").Value, "") = "N" Then
                        .NotNULL = True
                    Else
                        .NotNULL = False
                    End If
                    .Data_Default = IsNothingEx(oADO.Fields("DEF").Value, "")
                    .Comments = IsNothingEx(oADO.Fields("COMMENTS").Value, "")
                End With
                lhTableInfo.Add(odtoTableInfo)

                oADO.MoveNext()
                iCnt = iCnt + 1
            Loop

            oADO.Close()
            oADO = Nothing


            ' The second query returns the columns of the table's primary key constraint. POSITION
            ' is each column's place in the key, so in a key on (A, B) column B gets "2".
            sSQL = New Text.StringBuilder
            sSQL.Append(" SELECT ")
            sSQL.Append("      T4.COLUMN_NAME as CN ")
            sSQL.Append(" ,    T4.POSITION    as PK ")
            sSQL.Append(" FROM     USER_CONS_COLUMNS T4 ")
            sSQL.Append("     ,    USER_CONSTRAINTS T3 ")
            ' Constraints are joined by name only, which works because constraint names are unique
            ' within the user's own schema.
            sSQL.Append(" WHERE    T4.CONSTRAINT_NAME = T3.CONSTRAINT_NAME ")
            sSQL.Append(" AND  T3.CONSTRAINT_TYPE = 'P' ")
            sSQL.Append(" AND  T4.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "'")

            If Oracle_ExecuteSQL(oOracleDB _
                              , sSQL.ToString _
                              , oADO) = False Then
                Exit Try
            End If
            If oADO.EOF = False Then

                Do Until oADO.EOF

                    odtoPKTableInfo = Nothing

                    ' Each key column is looked up in the list the first query filled. Every entry
                    ' there has TABLENAME equal to sTableName, so matching on sTableName and the
                    ' column name finds it. Columns that are not in the key are left untouched.
                    odtoPKTableInfo = Get_TableInfo(lhTableInfo _
                                                    , sTableName _
                                                    , IsNothingEx(oADO.Fields("CN").Value, ""))

                    If odtoPKTableInfo IsNot Nothing Then
                        odtoPKTableInfo.PrimaryKey = IsNothingEx(oADO.Fields("PK").Value, "")
                    End If

                    oADO.MoveNext()
                Loop

            End If
            ' This is also reached when the key query returns no rows, so a table without a
            ' primary key still returns True.
            oADO.Close()
            oADO = Nothing

            Return True

        Catch ex As Exception

            Return False

        Finally
            ' Closes the recordset when an exception interrupted a loop; the normal paths have
            ' already set oADO to Nothing, so nothing is closed twice.
            If oADO IsNot Nothing Then
                oADO.Close()
                oADO = Nothing
            End If
        End Try

    End Function


    ''' <summary>
    ''' オラクルテーブルカラム情報
    ''' </summary>
    ''' <param name="oOracleDB">オラクルオブジェクト</param>
    ''' <param name="sTableName">テーブル名</param>
    ''' <param name="lColumn">カラムリスト</param>
    Public Function Oracle_GetTableColumn(ByVal oOracleDB As Object _
                                        , ByVal sTableName As String _
                                        , ByRef lColumn As List(Of String)) As Boolean

        Dim oADO As Object = Nothing
        Dim sSQL As Text.StringBuilder

        Try

            sSQL = New Text.StringBuilder
            ' Same rule as Oracle_GetTableInfo: the list is cleared, so on False it is left empty.
            lColumn.Clear()

            sSQL.Append("SELECT ")
            sSQL.Append("      T1.COLUMN_NAME AS COLUMNNAME ")
            sSQL.Append("FROM  USER_TAB_COLUMNS T1 ")
            sSQL.Append("WHERE     T1.TABLE_NAME = '" & Replace(sTableName, "'", "''") & "' ")
            sSQL.Append("ORDER BY  T1.COLUMN_ID ")

            If Oracle_ExecuteSQL(oOracleDB _
                              , sSQL.ToString _
                              , oADO) = False Then
                Exit Try
            End If

            ' A table name with no columns ends the call with False and an empty list.
            If oADO.EOF = True Then
                oADO.Close()
                oADO = Nothing
                Exit Try
            End If

            ' Column names are added in COLUMN_ID order.
            While oADO.EOF = False

                lColumn.Add(IsNothingEx(oADO.Fields("COLUMNNAME").Value, ""))
                oADO.MoveNext()
            End While

            oADO.Close()
            oADO = Nothing

            Return True

        Catch ex As Exception

            Return False

        Finally
            If oADO IsNot Nothing Then
                oADO.Close()
                oADO = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' ハッシュテーブルから索引情報を取得する
    ''' </summary>
    ''' <param name="lhTableInfo">情報が格納されたハッシュテーブル</param>
    ''' <param name="sTable">テーブル名</param>
    ''' <param name="sColumn">カラム名</param>
    Public Function Get_TableInfo(ByVal lhTableInfo As List(Of OracleTableInfo) _
                                        , ByVal sTable As String _
                                        , ByVal sColumn As String) As OracleTableInfo
        Dim odtoTableInfo As OracleTableInfo = Nothing

        ' A linear scan returns the first entry whose table and column names both match. If none
        ' matches, the loop ends and the function returns Nothing, which Oracle_GetTableInfo
        ' checks for.
        For Each odtoTableInfo In lhTableInfo

            With odtoTableInfo

                If .TableName = sTable And .ColumnName = sColumn Then
                    Return odtoTableInfo
                End If

            End With

        Next odtoTableInfo


    End Function
#End Region
#Region "共通処理"
    ''' <summary>
    ''' COMオブジェクトの解放
    ''' </summary>
    Private Sub MRComObject(ByRef oCom As Object)

        Dim iRef As Integer

        ' Any release error is ignored, and Finally always clears the caller's variable through
        ' ByRef.
        Try
            If oCom IsNot Nothing Then
                ' Objects that are not COM wrappers are skipped, since ReleaseComObject accepts
                ' only those.
                If Runtime.InteropServices.Marshal.IsComObject(oCom) = True Then
                    ' ReleaseComObject returns the wrapper's remaining reference count, so looping
                    ' until it reaches zero frees the wrapper even when it was referenced several
                    ' times.
                    Do
                        iRef = Runtime.InteropServices.Marshal.ReleaseComObject(oCom)
                    Loop While iRef > 0
                End If
            End If
        Catch
        Finally
            oCom = Nothing
        End Try

    End Sub

#End Region

End Module
