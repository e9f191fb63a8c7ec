' Extends a text box so that each typed or pasted character can be forced to upper or lower case,
' stripped of tabs, and checked one at a time against a regular expression. KeyDown and KeyUp
' record the Ctrl and Alt state that KeyPress reads, and KeyPress sends each typed printable
' character through Set_Format. The paste keys and the WM_PASTE message both become the TextPaste
' event, whose handler here filters the clipboard text through the same Set_Format and inserts the
' result. Setting FormatPattern expands its %…% shorthand tokens into a regex and compiles it for
' Set_Format to use.
Imports System.Text.RegularExpressions

Public Class TextBoxEx

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _FormatCase = FormatCases.Normal
    End Sub

    ''' <summary>
    ''' Raised from KeyDown and WndProc in place of the box's own paste; this class handles it
    ''' itself, and any outside subscriber runs as well.
    ''' </summary>
    Public Event TextPaste(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Enum FormatCases
        Normal
        Upper
        Lower
    End Enum

    Private _FormatCase As FormatCases
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("強制文字変換")> _
    Public Property FormatCase() As FormatCases
        Get
            Return _FormatCase
        End Get
        Set(ByVal Value As FormatCases)
            _FormatCase = Value
        End Set
    End Property

    ''' <summary>
    ''' Tabs are allowed by default; when False, typed tabs and tabs in pasted text are both
    ''' dropped.
    ''' </summary>
    Private _FormatTAB As Boolean = True
    <System.ComponentModel.Description("タブ文字を許可する")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Property FormatTAB() As Boolean
        Get
            Return _FormatTAB
        End Get
        Set(ByVal Value As Boolean)
            _FormatTAB = Value
        End Set
    End Property

    Private _FormatPattern As String
    ''' <summary>
    ''' Set only by the FormatPattern setter: True when the expanded pattern compiled, False when it
    ''' did not; an empty pattern leaves it as it was.
    ''' </summary>
    Private _IsFormatPattern As Boolean
    <System.ComponentModel.Description("正規表現が正しいかチェック")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Property IsFormatPattern() As Boolean
        Get
            Return _IsFormatPattern
        End Get
        Set(ByVal Value As Boolean)
            _IsFormatPattern = Value
        End Set
    End Property
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("正規表現で入力制限をかける")> _
    Public Property FormatPattern() As String
        Get
            Return _FormatPattern
        End Get
        Set(ByVal Value As String)
            ' The stored value, and so the getter, becomes the expanded pattern rather than the
            ' text given. An empty or Nothing pattern leaves oRegExp cleared and input
            ' unrestricted.
            _FormatPattern = Value
            oRegExp = Nothing
            If _FormatPattern <> "" Then
                Try
                    ' フォーマットパターン文字列の置換
                    _FormatPattern = Replace_FormatPattern(_FormatPattern)
                    _IsFormatPattern = True
                    ' If the expanded pattern is not valid regex syntax, this throws, the flag is
                    ' reset below and oRegExp stays Nothing, so no restriction applies.
                    oRegExp = New Regex(_FormatPattern, RegexOptions.Compiled)
                Catch ex As Exception
                    _IsFormatPattern = False
                End Try
            End If
        End Set
    End Property
    Private oRegExp As Regex = Nothing
    Private bCtrl As Boolean = False
    Private bAlt As Boolean = False

    Private Sub TextBoxEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        bCtrl = e.Control
        bAlt = e.Alt
        ' Ctrl+V and Shift+Insert paste through TextPaste also where the box would paste them
        ' itself and send no WM_PASTE (under Mono).
        If e.KeyData = (Keys.Control Or Keys.V) OrElse e.KeyData = (Keys.Shift Or Keys.Insert) Then
            RaiseEvent TextPaste(Me, New System.EventArgs())
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub TextBoxEx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Asc gives the code-page value, which for double-byte characters can be negative, so
        ' those skip the control-character case and reach Set_Format.
        Dim iKey As Short = Asc(e.KeyChar)

        ' The first true case wins: with Ctrl or Alt held the character passes untouched; a tab is
        ' replaced by Chr(0) only when FormatTAB is False; other control characters such as
        ' backspace and Enter pass untouched.
        Select Case True
            Case bAlt, bCtrl
            Case iKey = 9 And Me.FormatTAB = False
                e.KeyChar = Chr(0)    'タブ処理
            Case (iKey >= 0 And iKey <= 31)
            Case Else
                e.KeyChar = Set_Format(e.KeyChar)
        End Select

    End Sub

    Private Sub TextBoxEx_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        bCtrl = e.Control
        bAlt = e.Alt
    End Sub

    Private Sub TextBoxEx_TextPaste( _
            ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextPaste
        Dim s As String
        Dim sb As System.Text.StringBuilder
        Dim c, ch As Char

        ' A read-only box takes no paste.
        If Me.ReadOnly Then Exit Sub

        s = Clipboard.GetText

        sb = New System.Text.StringBuilder
        ' Unlike KeyPress, every pasted character, control characters included, goes through
        ' Set_Format, so with a pattern set a line break is kept only if it matches.
        For Each c In s.ToCharArray
            ' A tab is dropped unless FormatTAB allows it, as KeyPress does for a typed one.
            If c = vbTab And Me.FormatTAB = False Then Continue For

            ch = Set_Format(c)
            If ch <> Chr(0) Then
                sb.Append(ch)
            End If
        Next c
        ' Replaces the selection, or inserts at the caret, with the filtered text; if the
        ' clipboard holds no text this is an empty string and the selection is cleared.
        Me.SelectedText = sb.ToString()

        sb = Nothing
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' &H302 is WM_PASTE; it is not passed to the base procedure, so the box's own paste
            ' never runs and TextPaste inserts the filtered text instead.
            Case &H302
                'TextPaste処理
                RaiseEvent TextPaste(Me, New System.EventArgs())
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the character after case conversion, or Chr(0) when a compiled pattern exists and
    ''' does not match it; the paste handler drops Chr(0). The match is unanchored on a
    ''' one-character string, so with "%9%", expanded to [0-9], "5" is kept and "a" becomes Chr(0).
    ''' </summary>
    Private Function Set_Format(ByVal c As Char) As Char
        Dim ch As Char
        'フォーマット処理
        ch = c
        Select Case _FormatCase
            Case FormatCases.Upper
                ch = UCase(ch)
            Case FormatCases.Lower
                ch = LCase(ch)
        End Select
        If Not (oRegExp Is Nothing) Then
            If Not oRegExp.Match(ch).Success Then ch = Chr(0)
        End If

        Return ch
    End Function

    ' パターン文字列をクランプする
    Private Function Replace_FormatPattern(ByVal s As String) As String


        Dim sPattern As String

        sPattern = s
        ' Replace compares case-sensitively and the replacements run top to bottom, so combined
        ' tokens expand first into single tokens that later lines expand in turn: "%#%" becomes
        ' "%9%|%@%", then "[0-9]|[ -/:-@[-`{-~]". Text matching no token stays as plain regex.
        Replace_FormatPattern = sPattern

        '= %#%+文字は半角 =
        sPattern = Replace(sPattern, "%#%", "%9%|%@%")
        sPattern = Replace(sPattern, "%＃＃%", "%９%|%＠＠%")

        '= % + 文字は半角 =
        sPattern = Replace(sPattern, "%＃%", "%９%|%＠%")
        '= %A%=半角英大文字 =
        sPattern = Replace(sPattern, "%A%", "[A-Z]")
        sPattern = Replace(sPattern, "%Ａ%", "[Ａ-Ｚ]")
        '= %a%=半角英小文字 =
        sPattern = Replace(sPattern, "%a%", "[a-z]")
        sPattern = Replace(sPattern, "%ａ%", "[ａ-ｚ]")
        '= %9%=半角数字 =
        sPattern = Replace(sPattern, "%9%", "[0-9]")
        sPattern = Replace(sPattern, "%９%", "[０-９]")
        '= 記号（半角） =
        sPattern = Replace(sPattern, "%@%", "[ -/:-@[-`{-~]") 'スペースを含む
        sPattern = Replace(sPattern, "%＠＠%", "%＠%|[①②③④⑤⑥⑦⑧⑨⑩⑪⑫⑬⑭⑮⑯⑰⑱⑲⑳ⅠⅡⅢⅣⅤⅥⅦⅧⅨⅩ㍉㌔㌢㍍㌘㌧㌃㌶㍑㍗㌍㌦㌣㌫㍊㌻㎜㎝㎞㎎㎏㏄㎡㍻〝〟№㏍℡㊤㊥㊦㊧㊨㈱㈲㈹㍾㍽㍼≒≡∫∮∑√⊥∠∟⊿∵∩∪]")
        ' ChrW(&H201D) is the ” that Chr(-32408) gives in code page 932; Mono has no such code page.
        sPattern = Replace(sPattern, "%＠%", "[、。，．：；？！゛゜´｀¨＾￣＿ヽヾゝゞ〃仝々〆〇ー―‐／＼～∥｜…‥‘’" & ChrW(&H201D).ToString & "（）〔〕［］｛｝〈〉《》「」『』【】＋－±×÷＝≠＜＞≦≧∞∴♂♀°′″℃￥＄￠￡％＃＆＊＠§☆★○●◎◇◆□■△▲▽▼※〒→←↑↓〓∈∋⊆⊇⊂⊃∪∩∧∨￢⇒⇔∀∃∠⊥⌒∂∇≡≒≪≫√∽∝∵∫∬Å‰♯♭♪†‡¶◯]")
        ' JIS X 0201仮名=半角カタカナ　
        sPattern = Replace(sPattern, "%KK%", "%K%|[ ､｡ｰ]")
        ' Runs after the %KK% line, so the %K% that line leaves behind is expanded here too.
        sPattern = Replace(sPattern, "%K%", "[ｦ-ｯｱ-ﾟ]")
        '= JIS X 0208仮名=全角カタカナ　
        sPattern = Replace(sPattern, "%ＫＫ%", "%Ｋ%|[　、。ー]")
        sPattern = Replace(sPattern, "%Ｋ%", "[ァ-ヶ]")
        sPattern = Replace(sPattern, "%ＪＪ%", "%Ｊ%|[　、。ー]")
        sPattern = Replace(sPattern, "%Ｊ%", "[ぁ-ん]")
        '= %Ｚ%=全角文字 =
        sPattern = Replace(sPattern, "%Ｚ%", "^[ 　]*[^ -~｡-ﾟ]*[ 　]*$")
        '= %H%=半角文字 =
        sPattern = Replace(sPattern, "%H%", "[ -~｡-ﾟ]")

        Replace_FormatPattern = sPattern
    End Function
End Class
