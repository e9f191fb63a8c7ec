''' <summary>
''' Helpers shared by the Syreza controls and the programs that use them: value checks, the search
''' of PATH, and ini files kept in managed code (sections in [ ], one key=value a line).
''' </summary>
Public Module mdlSystem

#Region " 値チェック "
    ''' <summary>Nothing and DBNull give the default; any other value its text.</summary>
    Public Function IsNothingEx(ByVal oValue As Object, ByVal sDefault As String) As String
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return sDefault
        Return oValue.ToString
    End Function

    ''' <summary>True when the text is one or more digits, e.g. the "6" of TIMESTAMP(6).</summary>
    Public Function IsNumber(ByVal sText As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(IsNothingEx(sText, ""), "^[0-9]+$")
    End Function

    ''' <summary>
    ''' Finds the next sStart at or after iStart and the next sEnd after it. iPosiStart and
    ''' iPosiEnd get their 0-based positions; False when either is missing.
    ''' </summary>
    Public Function Get_PairChar(ByVal iStart As Integer, ByVal sText As String, ByVal sStart As String, ByVal sEnd As String, _
                                 ByRef iPosiStart As Integer, ByRef iPosiEnd As Integer) As Boolean
        If iStart >= sText.Length Then Return False
        iPosiStart = sText.IndexOf(sStart, iStart)
        If iPosiStart < 0 Then Return False
        iPosiEnd = sText.IndexOf(sEnd, iPosiStart + sStart.Length)
        Return iPosiEnd >= 0
    End Function

    ''' <summary>The full path of a program found in a folder of PATH, or "".</summary>
    Public Function Get_ENV_PATH(ByVal sFile As String) As String
        For Each sDir As String In IsNothingEx(Environment.GetEnvironmentVariable("PATH"), "").Split(IO.Path.PathSeparator)
            If sDir <> "" AndAlso IO.File.Exists(IO.Path.Combine(sDir, sFile)) Then Return IO.Path.Combine(sDir, sFile)
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Opens a file or folder with the program that the desktop gives it, as Process.Start(path)
    ''' does on Windows. Mono hands that to no program, so elsewhere xdg-open is started with it.
    ''' </summary>
    Public Function Start_Shell(ByVal sPath As String) As Process
        If Environment.OSVersion.Platform <> PlatformID.Unix Then Return Process.Start(sPath)
        Return Process.Start(New ProcessStartInfo("xdg-open", """" & sPath & """") With {.UseShellExecute = False})
    End Function
#End Region

#Region " iniファイル "
    Public Function Get_ini_String(ByVal sApp As String, ByVal sKey As String, ByVal sDefault As String, ByVal sPath As String) As String
        Dim lLines As List(Of String) = Read_ini(sPath)
        Dim iLine As Integer = Find_ini_Key(lLines, sApp, sKey)
        If iLine < 0 Then Return sDefault
        Return lLines(iLine).Substring(lLines(iLine).IndexOf("=") + 1)
    End Function

    ''' <summary>
    ''' Writes one key. A Nothing value removes the key, and a Nothing key removes the whole
    ''' section, as the Windows profile calls do.
    ''' </summary>
    Public Function Set_ini_String(ByVal sApp As String, ByVal sKey As String, ByVal sValue As String, ByVal sPath As String) As Boolean
        Dim lLines As List(Of String) = Read_ini(sPath)
        Dim iSection As Integer = Find_ini_Section(lLines, sApp)
        If sKey Is Nothing Then
            If iSection >= 0 Then lLines.RemoveRange(iSection, End_ini_Section(lLines, iSection) - iSection)
        Else
            Dim iLine As Integer = Find_ini_Key(lLines, sApp, sKey)
            If iLine >= 0 Then
                If sValue Is Nothing Then lLines.RemoveAt(iLine) Else lLines(iLine) = sKey & "=" & sValue
            ElseIf sValue IsNot Nothing Then
                If iSection < 0 Then
                    lLines.Add("[" & sApp & "]")
                    iSection = lLines.Count - 1
                End If
                lLines.Insert(End_ini_Section(lLines, iSection), sKey & "=" & sValue)
            End If
        End If
        Try
            IO.File.WriteAllText(sPath, String.Join(vbCrLf, lLines) & vbCrLf, System.Text.Encoding.Default)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Get_ini_Integer(ByVal sApp As String, ByVal sKey As String, ByVal iDefault As Integer, ByVal sPath As String) As Integer
        Dim sValue As String = Get_ini_String(sApp, sKey, "", sPath)
        If IsNumeric(sValue) Then Return CInt(sValue)
        Return iDefault
    End Function

    Public Function Set_ini_Integer(ByVal sApp As String, ByVal sKey As String, ByVal iValue As Integer, ByVal sPath As String) As Boolean
        Return Set_ini_String(sApp, sKey, iValue.ToString, sPath)
    End Function

    ''' <summary>The stored path, or sDefault when the key is missing or empty.</summary>
    Public Function Get_ini_FilePath(ByVal sApp As String, ByVal sKey As String, ByVal sDefault As String, ByVal sPath As String) As String
        Dim sValue As String = Get_ini_String(sApp, sKey, "", sPath)
        If sValue = "" Then Return sDefault
        Return sValue
    End Function

    ''' <summary>
    ''' Reads each public property of a settings object from the section named after its class;
    ''' keys that are missing keep the property's value.
    ''' </summary>
    Public Sub Get_OptionSetting(ByVal oSetting As Object, ByVal sPath As String)
        For Each oProp As Reflection.PropertyInfo In oSetting.GetType.GetProperties
            Dim sValue As String = Get_ini_String(oSetting.GetType.Name, oProp.Name, Nothing, sPath)
            If sValue IsNot Nothing Then oProp.SetValue(oSetting, Convert.ChangeType(sValue, oProp.PropertyType), Nothing)
        Next
    End Sub

    Public Sub Set_OptionSetting(ByVal oSetting As Object, ByVal sPath As String)
        For Each oProp As Reflection.PropertyInfo In oSetting.GetType.GetProperties
            Set_ini_String(oSetting.GetType.Name, oProp.Name, IsNothingEx(oProp.GetValue(oSetting, Nothing), ""), sPath)
        Next
    End Sub

    Private Function Read_ini(ByVal sPath As String) As List(Of String)
        If sPath = "" OrElse Not IO.File.Exists(sPath) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllText(sPath, System.Text.Encoding.Default).Replace(vbCr, "").Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Private Function Find_ini_Section(ByVal lLines As List(Of String), ByVal sApp As String) As Integer
        Return lLines.FindIndex(Function(s) String.Compare(s.Trim, "[" & sApp & "]", True) = 0)
    End Function

    ''' <summary>The index of the line after the section's last line.</summary>
    Private Function End_ini_Section(ByVal lLines As List(Of String), ByVal iSection As Integer) As Integer
        Dim iLine As Integer = iSection + 1
        Do While iLine < lLines.Count AndAlso Not lLines(iLine).Trim.StartsWith("[")
            iLine += 1
        Loop
        Return iLine
    End Function

    Private Function Find_ini_Key(ByVal lLines As List(Of String), ByVal sApp As String, ByVal sKey As String) As Integer
        Dim iSection As Integer = Find_ini_Section(lLines, sApp)
        If iSection < 0 Then Return -1
        For iLine As Integer = iSection + 1 To End_ini_Section(lLines, iSection) - 1
            Dim iEq As Integer = lLines(iLine).IndexOf("=")
            If iEq > 0 AndAlso String.Compare(lLines(iLine).Substring(0, iEq).Trim, sKey, True) = 0 Then Return iLine
        Next
        Return -1
    End Function
#End Region

End Module
