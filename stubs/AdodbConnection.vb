' Stand-in for ADO's Connection and Recordset (ADODB.Connection with the MSDAORA provider), for
' running under Mono where there is no COM. It hands the SQL to MariaDB in ORACLE sql_mode via
' MySqlConnector; the server comes from the ADODB_STUB_SERVER environment variable.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection

        Private oConn As MySqlConnection

        Public Property Provider As String
        Public Property CursorLocation As Integer

        ' Whatever the host (TNS name) is, the connection goes to the ADODB_STUB_SERVER server;
        ' the user's schema is the database of the same name.
        Public Sub Open(ByVal sHost As String, ByVal sUser As String, ByVal sPass As String)
            Dim sServer As String = Environment.GetEnvironmentVariable("ADODB_STUB_SERVER")
            If String.IsNullOrEmpty(sServer) Then
                Throw New InvalidOperationException("ADODB_STUB_SERVER is not set.")
            End If
            Dim oBuilder As New MySqlConnectionStringBuilder(sServer)
            oBuilder.UserID = sUser
            oBuilder.Password = sPass
            oBuilder.Database = sUser
            Dim oNew As New MySqlConnection(oBuilder.ConnectionString)
            Try
                oNew.Open()
                Using oCmd As New MySqlCommand("SET SESSION sql_mode='ORACLE'", oNew)
                    oCmd.ExecuteNonQuery()
                End Using
            Catch
                oNew.Dispose()
                Throw
            End Try
            oConn = oNew
        End Sub

        ' Reads every row into memory (client-side cursor).
        Public Function Execute(ByVal sSql As String) As Recordset
            Dim oRs As New Recordset
            Using oCmd As New MySqlCommand(OuterJoinToAnsi(FractionToMariaDB(sSql)), oConn)
                Using oReader As MySqlDataReader = oCmd.ExecuteReader()
                    For i As Integer = 0 To oReader.FieldCount - 1
                        oRs.Names.Add(oReader.GetName(i))
                    Next
                    While oReader.Read()
                        Dim aRow(oReader.FieldCount - 1) As Object
                        oReader.GetValues(aRow)
                        oRs.Rows.Add(aRow)
                    End While
                End Using
            End Using
            Return oRs
        End Function

        Public Sub Close()
            If oConn IsNot Nothing Then oConn.Dispose()
            oConn = Nothing
        End Sub

        ' ORACLE mode has no (+) marker: "FROM A T1 , B T2 WHERE ... T2.C(+) = T1.D" becomes
        ' "FROM A T1 LEFT JOIN B T2 ON T2.C = T1.D WHERE ... 1=1".
        Private Shared Function OuterJoinToAnsi(ByVal sSql As String) As String
            Dim oCond As New Regex("(\w+)\.(\w+)\s*\(\+\)\s*=\s*(\w+\.\w+)")
            Dim m As Match = oCond.Match(sSql)
            While m.Success
                Dim sAlias As String = m.Groups(1).Value
                Dim sOn As String = sAlias & "." & m.Groups(2).Value & " = " & m.Groups(3).Value
                sSql = sSql.Substring(0, m.Index) & "1=1" & sSql.Substring(m.Index + m.Length)
                sSql = Regex.Replace(sSql, "(\bFROM\b[^()]*?),\s*(\w+)\s+" & sAlias & "\b",
                                     "$1 LEFT JOIN $2 " & sAlias & " ON " & sOn, RegexOptions.IgnoreCase)
                m = oCond.Match(sSql)
            End While
            Return sSql
        End Function

        ' MariaDB's TO_CHAR has no FF element (the fraction of a second, FF1 to FF9 digits; FF six):
        ' "TO_CHAR(C,'hh24:mi:ss.ff3')" becomes "(TO_CHAR(C,'hh24:mi:ss.') || RPAD(DATE_FORMAT(C,'%f'),3,'0'))".
        Private Shared Function FractionToMariaDB(ByVal sSql As String) As String
            Return Regex.Replace(sSql, "TO_CHAR\(([^,()]+),'([^']*)'\)",
                Function(m As Match)
                    Dim sCol As String = m.Groups(1).Value
                    Dim aPart() As String = Regex.Split(m.Groups(2).Value, "(FF[1-9]?)", RegexOptions.IgnoreCase)
                    If aPart.Length = 1 Then Return m.Value
                    Dim lOut As New List(Of String)
                    For i As Integer = 0 To aPart.Length - 1
                        If i Mod 2 = 1 Then
                            Dim sDigits As String = If(aPart(i).Length = 3, aPart(i).Substring(2), "6")
                            lOut.Add("RPAD(DATE_FORMAT(" & sCol & ",'%f')," & sDigits & ",'0')")
                        ElseIf aPart(i) <> "" Then
                            lOut.Add("TO_CHAR(" & sCol & ",'" & aPart(i) & "')")
                        End If
                    Next
                    Return "(" & String.Join(" || ", lOut) & ")"
                End Function, RegexOptions.IgnoreCase)
        End Function

    End Class

    Public Class Recordset

        Friend Names As New List(Of String)
        Friend Rows As New List(Of Object())
        Private iPos As Integer

        Public ReadOnly Property EOF As Boolean
            Get
                Return iPos >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ' Looked up by name ignoring case, as ADO does.
        Public Function Fields(ByVal sName As String) As Field
            For i As Integer = 0 To Names.Count - 1
                If String.Equals(Names(i), sName, StringComparison.OrdinalIgnoreCase) Then
                    Return New Field(Rows(iPos)(i))
                End If
            Next
            Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & sName)
        End Function

        Public Sub MoveNext()
            iPos = iPos + 1
        End Sub

        Public Sub Close()
            Rows.Clear()
            iPos = 0
        End Sub

    End Class

    Public Class Field

        Private oValue As Object

        Friend Sub New(ByVal oVal As Object)
            oValue = oVal
        End Sub

        ' SQL NULL is DBNull.Value.
        Public ReadOnly Property Value As Object
            Get
                Return oValue
            End Get
        End Property

    End Class

End Namespace
