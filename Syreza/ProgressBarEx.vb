Imports System.ComponentModel
Public Class ProgressBarEx : Inherits System.Windows.Forms.UserControl

#Region "メンバー宣言"
    ''' <summary>
    ''' Set_Values compares RegistKey with this constant on every redraw. Only an exact match lets
    ''' the labels show the percentage or the custom Text. Any other key, including the initial
    ''' unset one, shows the unregistered caption instead.
    ''' </summary>
    Private Const C_REG As String = _
    "2773105311531153105311031033108310531103107249280311431113103311431013115311526629731142693120"

#Region "変数宣言"
    ''' <summary>
    ''' Starts unset, so the control shows the unregistered caption until a matching key is
    ''' assigned.
    ''' </summary>
    Private _RegistKey As String
    ''' <summary>
    ''' When empty, Set_Values captions the bar with the filled percentage instead of this text.
    ''' </summary>
    Private _Text As String
    Private _Maximum As Integer
    Private _Minimum As Integer
    Private _Value As Integer
    ''' <summary>
    ''' Amount PerformStep adds to Value. It may be negative or zero; nothing limits it.
    ''' </summary>
    Private _StepValue As Integer
#End Region

#End Region

#Region "プロパティ定義"
#Region "特殊プロパティ"
    <Description("レジストキー"), Category("CustomPropaty")> _
    Public Property RegistKey() As String
        Get
            Return _RegistKey
        End Get
        Set(ByVal Value As String)
            ' Redraws at once, so the caption switches between registered and unregistered text
            ' without waiting for a value change.
            _RegistKey = Value
            Set_Values()
        End Set
    End Property
    <Description("Value の代わりに表示するテキストです。"), Category("CustomPropaty")> _
    Overloads Overrides Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            ' Only stored; the labels pick it up on the next Value or RegistKey change or resize.
            _Text = Value
        End Set
    End Property
    <Description("PerformStep() メソッドが呼び出されたときに、コントロールの現在の値をインクリメントする量です。 "), Category("動作")> _
    Public Property StepValue() As Integer
        Get
            Return _StepValue
        End Get
        Set(ByVal Value As Integer)
            _StepValue = Value
        End Set
    End Property
    <Description("この ProgressBarEx が処理している範囲の上限です。"), Category("動作")> _
    Public Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal Value As Integer)
            ' Bounds are stored as given and do not redraw. Out-of-order or equal bounds are
            ' absorbed by Set_Values, which clamps the fill fraction to the range 0 to 1.
            _Maximum = Value
        End Set
    End Property
    <Description("この ProgressBarEx が処理している範囲の下限です。"), Category("動作")> _
    Public Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal Value As Integer)
            _Minimum = Value
        End Set
    End Property
    <Description("最小および最大プロパティで指定された範囲内の ProgressBarEx の現在の値です。"), Category("動作")> _
    Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is accepted, even outside Minimum..Maximum. The drawn fill and the
            ' percentage are clamped, but the stored value is not.
            _Value = Value
            Set_Values()
        End Set
    End Property
    <Description("バーの背景色です。"), Category("CustomPropaty")> _
    Public Property BaseColor() As System.Drawing.Color
        Get
            Return picBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The colour and image properties keep no fields of their own; they read and write the
            ' child picture boxes and labels directly.
            picBase.BackColor = Value
        End Set
    End Property
    <Description("Value部の背景色です。"), Category("CustomPropaty")> _
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return picValue.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            picValue.BackColor = Value
        End Set
    End Property
    <Description("バーの文字列色です。"), Category("CustomPropaty")> _
    Public Property BaseForeColor() As System.Drawing.Color
        Get
            Return lblBase.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            lblBase.ForeColor = Value
        End Set
    End Property
    <Description("Value部の文字列色です。"), Category("CustomPropaty")> _
    Public Property ValueForeColor() As System.Drawing.Color
        Get
            Return lblValue.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            lblValue.ForeColor = Value
        End Set
    End Property
    <Description("バーの背景画像です。"), Category("CustomPropaty")> _
    Public Property BaseImage() As System.Drawing.Image
        Get
            Return picBase.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            picBase.Image = Value
        End Set
    End Property
    <Description("Value部の背景画像です。"), Category("CustomPropaty")> _
    Public Property ValueImage() As System.Drawing.Image
        Get
            Return picValue.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            picValue.Image = Value
        End Set
    End Property
#End Region
#Region "デフォルトプロパティ無効定義プロパティ"
    ''' <summary>
    ''' Shadowed only to hide these members from the property grid; the getters and setters pass
    ''' straight through to the base control.
    ''' </summary>
    <Browsable(False), Category("利用不可")> _
    Shadows Property CausesValidation() As Boolean
        Get
            Return MyBase.CausesValidation
        End Get
        Set(ByVal Value As Boolean)
            MyBase.CausesValidation = Value
        End Set
    End Property
    <Browsable(False), Category("利用不可")> _
    Shadows Property AllowDrop() As Boolean
        Get
            Return MyBase.AllowDrop
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AllowDrop = Value
        End Set
    End Property
    <Browsable(False), Category("利用不可")> _
    Overloads Property AutoValidate() As System.Windows.Forms.AutoValidate
        Get
            Return MyBase.AutoValidate
        End Get
        Set(ByVal Value As System.Windows.Forms.AutoValidate)
            MyBase.AutoValidate = Value
        End Set
    End Property
#End Region
#End Region

#Region "イベントハンドラ定義"
#Region "コンストラクタ・デストラクタ"
    Public Sub New()
        MyBase.New()

        'この呼び出しは必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        _Text = ""
        ' These defaults give a 0 to 100 range stepped by 10.
        _Maximum = 100
        _Minimum = 0
        _StepValue = 10
        _Value = 0

        Me.BorderStyle = BorderStyle.None
        picBase.BackColor = Nothing
        lblBase.ForeColor = Color.Blue
        picValue.BackColor = Color.Blue
        lblValue.ForeColor = Color.White
        With picBase
            .SizeMode = PictureBoxSizeMode.StretchImage
        End With
        With picValue
            .SizeMode = PictureBoxSizeMode.StretchImage
        End With
        With lblValue
            .Left = 0
            .Top = 0
            ' lblValue becomes a child of the fill, so it is clipped to the fill's width. Its
            ' colour shows over the filled part while lblBase shows over the rest. Transparent
            ' backgrounds let each label show its parent picture box's colour or image.
            picValue.Controls.Add(lblValue)
            .BackColor = Color.Transparent
        End With
        With lblBase
            picBase.Controls.Add(lblBase)
            .BackColor = Color.Transparent
        End With
        ' Draws the initial state. Because no key is set yet, this shows the unregistered caption.
        Set_Values() '初期表示セット
    End Sub
#End Region
    ''' <summary>
    ''' lblBase is anchored to all sides. Matching lblValue's size to it keeps both centred captions
    ''' in the same place. The fill is anchored left only, so its width is set again from the value.
    ''' </summary>
    Private Sub ProgressBarEx_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        With lblValue
            .Width = lblBase.Width
            .Height = lblBase.Height
        End With
        Set_Values()
    End Sub
#End Region

#Region "メソッド定義"
    Public Sub PerformStep()
        ' Stops only once Value has reached Maximum, so a step can overshoot. For example, Value
        ' 95 with step 10 becomes 105, which is drawn full and captioned 100 %.
        If _Value >= _Maximum Then Exit Sub
        ' Goes through the property rather than the field so that Set_Values redraws.
        Value += _StepValue
    End Sub
    Private Sub Set_Values()
        Dim BaseWidth, ValueWidth As Double
        ' Fraction of the range that is filled. For example, Minimum 0, Maximum 100 and Value 35
        ' give 0.35, so a 100-pixel base gets a 35-pixel fill. An empty range (Maximum = Minimum)
        ' gives 0 / 0, which is drawn empty.
        ValueWidth = ((_Value - _Minimum) / (_Maximum - _Minimum))
        ' A negative fraction comes from Value below Minimum or from Maximum below Minimum. NaN
        ' comes from Value equal to an empty range's bound. With Minimum = Maximum = 50 and Value
        ' 60, the result is 10 / 0, positive infinity, which the next line turns into a full bar.
        If ValueWidth < 0 OrElse Double.IsNaN(ValueWidth) Then ValueWidth = 0
        If ValueWidth >= 1 Then ValueWidth = 1
        picValue.Width = picBase.Width * ValueWidth
        If ValueWidth = 1 Then
            picValue.Width = picBase.Width + 1
        Else
            ' The Double width is converted to Integer with rounding. For example, 101 × 0.345 =
            ' 34.845 gives a 35-pixel fill.
            picValue.Width = picBase.Width * ValueWidth
        End If
        ' Refresh repaints synchronously, so the bar updates even when Value is changed in a loop
        ' on the UI thread.
        picBase.Refresh()
        picValue.Refresh()
        ' An exact string comparison; a key that differs in any character counts as unregistered.
        If _RegistKey = C_REG Then
            If _Text = "" Then
                ' CInt rounds halves to even. For example, Value 125 in a 0 to 1000 range gives
                ' 0.125, which shows as "12 %". Both labels get the same text so the caption reads
                ' the same on either side of the fill edge.
                lblValue.Text = CInt((ValueWidth * 100)) & " %"
                lblBase.Text = CInt((ValueWidth * 100)) & " %"
            Else
                lblValue.Text = _Text
                lblBase.Text = _Text
            End If
        Else
            lblValue.Text = "シェアウェア「未レジスト」"
            lblBase.Text = "シェアウェア「未レジスト」"
        End If
    End Sub
#End Region
End Class
