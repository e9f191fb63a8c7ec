' Provides a connect and disconnect control that keeps the current Oracle connection object, its
' display name and credentials, and the tool paths used with it. The constructor takes default
' tool paths from Get_ENV_PATH and builds the tnsnames.ora location from where SQL*Plus sits. It
' then passes those defaults to Get_ini_FilePath, reading from an INI file beside the application.
' The button opens FormOracle to pick a host while disconnected, or raises DisConnect while
' connected. The class handles its own Connect and DisConnect events to keep the flag, the text
' box colour, the cached credentials and the button label in step.
Imports System.Runtime.InteropServices

Public Class OracleConnect

    ''' <summary>
    ''' The file name only; Get_Oracle_Path joins it to the application startup folder to form the
    ''' full INI path.
    ''' </summary>
    Private Const C_INI_NAME As String = "OracleSetting.ini"
    ''' <summary>
    ''' Connection object returned by FormOracle; Nothing means there is no connection, which
    ''' Show_HostList uses to choose which event to raise.
    ''' </summary>
    Private _OracleDB As Object = Nothing
    ''' <summary>
    ''' An empty value tells SettingName to build the name from user and host on first read.
    ''' </summary>
    Private _SettingName As String = ""
    Private _Host As String = ""
    Private _User As String = ""
    Private _Pass As String = ""
    ''' <summary>
    ''' Set only by the Connect and DisConnect handlers below.
    ''' </summary>
    Private _IsConnect As Boolean = False

    '___________________________________________
    '|Oracle接続クラス
    Private _OraclePath As New OraclePath


    '====================================
    '|Public接続
    Public Event Connect(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DisConnect(ByVal sender As Object, ByVal e As System.EventArgs)

#Region "プロパティー"
    Public ReadOnly Property OraclePath() As OraclePath
        Get
            OraclePath = _OraclePath
        End Get
    End Property
    ''' <summary>
    ''' DBコネクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OracleDB() As Object
        Get
            OracleDB = _OracleDB
        End Get
        Set(ByVal Value As Object)
            _OracleDB = Value
        End Set
    End Property

    ''' <summary>
    ''' 接続先表示名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SettingName() As String
        Get
            ' For example, user "app" and host "db1" give "app@db1". The result is cached, so it
            ' only changes after DisConnect clears the field or a host is picked again.
            If _SettingName = "" Then _SettingName = (_User & "@" & _Host)
            SettingName = _SettingName
        End Get
    End Property
    ''' <summary>
    ''' DB接続先
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Host() As String
        Get
            Host = _Host
        End Get
    End Property
    ''' <summary>
    ''' DB接続ユーザ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property User() As String
        Get
            User = _User
        End Get
    End Property
    ''' <summary>
    ''' DB接続パス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Pass() As String
        Get
            Pass = _Pass
        End Get
    End Property
    ''' <summary>
    ''' DB接続状態
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsConnect() As Boolean
        Get
            IsConnect = _IsConnect
        End Get
    End Property
#End Region

#Region "スタート"

    Private Sub OracleConnect_Connect(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Connect
        _IsConnect = True
        txtOracle.BackColor = System.Drawing.Color.Yellow
        Call Set_Button_Image(False)
    End Sub

    Private Sub OracleConnect_DisConnect(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DisConnect
        ' DisConnect is also raised when the host dialog returns OK without a connection, so there
        ' may be nothing to close.
        If Not _OracleDB Is Nothing Then
            Call Oracle_Disconnect(_OracleDB)
        End If

        ' An empty Color puts the text box back to its default background, undoing the yellow set
        ' on connect.
        txtOracle.BackColor = New System.Drawing.Color
        txtOracle.Text = ""

        _SettingName = ""
        _Host = ""
        _User = ""
        _Pass = ""
        Call Set_Button_Image(True)
        _IsConnect = False

    End Sub


    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Call Get_Oracle_Path()

        ' The control always starts out disconnected, so the button begins with the connect label.
        Call Set_Button_Image(True)
    End Sub

#End Region

#Region "関数"

    '====================================
    '|ボタン押下
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click

        Try
            ' The button toggles: while connected it disconnects, otherwise it opens the host
            ' list.
            If _IsConnect Then
                RaiseEvent DisConnect(Me, e)
            Else
                Call Show_HostList()
            End If
        Catch ex As Exception

            ' Only the method where the exception was thrown is shown, not the exception message.
            System.Windows.Forms.MessageBox.Show(ex.TargetSite.ToString(), _
                                                 "btnConnect_Click", _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub


    '-----------------------------------
    '|オラクル接続先の変更
    Public Sub Show_HostList()
        ' A cancelled host dialog leaves the connection state and the cached credentials
        ' unchanged.
        If Show_OracleHost() Then
            If Not _OracleDB Is Nothing Then
                RaiseEvent Connect(Me, New System.EventArgs)
            Else
                RaiseEvent DisConnect(Me, New System.EventArgs)
            End If
        End If
    End Sub

    '-----------------------------------
    '|Oracle操作パス定義
    Public Function Show_FormOraclePath() As Boolean
        Dim Form As New FormOraclePath
        With Form
            .OraclePath = _OraclePath
            Show_FormOraclePath = (.ShowDialog() = DialogResult.OK)
            ' The path object is read back whatever the dialog result is.
            _OraclePath = .OraclePath
            .Dispose()
        End With
    End Function

    '-----------------------------------
    '|ボタンイメージ設定
    Private Sub Set_Button_Image(ByVal bConnect As Boolean)
        If bConnect Then
            btnConnect.Text = "接続"
        Else
            btnConnect.Text = "切断"
        End If
    End Sub

    '-----------------------------------
    '|Oracle実行パス取得
    Private Sub Get_Oracle_Path()

        With _OraclePath

            .INI = My.Computer.FileSystem.CombinePath(Application.StartupPath, C_INI_NAME)

            .SqlPlus = Get_ENV_PATH(C_ORA_PLUS_EXE)
            .SqlPlusW = Get_ENV_PATH(C_ORA_PLUSW_EXE)
            .SqlLoader = Get_ENV_PATH(C_ORA_ROADER_EXE)
            If My.Computer.FileSystem.FileExists(.SqlPlus) Then
                Dim strBinDir As String = My.Computer.FileSystem.GetParentPath(.SqlPlus)
                ' For example, SQL*Plus at C:\ora\bin\sqlplus.exe gives the bin folder C:\ora\bin,
                ' its parent C:\ora, and so C:\ora\network\ADMIN\tnsnames.ora.
                .TnsNamesOra = My.Computer.FileSystem.GetParentPath(strBinDir) & "\network\ADMIN\tnsnames.ora"
            Else
                .TnsNamesOra = ""
            End If

            ' Each value found so far is passed in as the default for its INI key. The tnsnames
            ' default comes from the environment SQL*Plus path, not from an INI override of it.
            .SqlPlus = Get_ini_FilePath("PATH", "SqlPlus", .SqlPlus, .INI)
            .SqlPlusW = Get_ini_FilePath("PATH", "SqlPlusW", .SqlPlusW, .INI)
            .TnsNamesOra = Get_ini_FilePath("PATH", "TnsNames", .TnsNamesOra, .INI)
            .SqlLoader = Get_ini_FilePath("PATH", "SqlLoader", .SqlLoader, .INI)
        End With
    End Sub

    '-----------------------------------
    '|オラクルのホスト先選択フォームの表示（Oracle）
    Private Function Show_OracleHost() As Boolean
        Dim Form As New FormOracle
        With Form
            ' Owning the dialog by the form that hosts this control keeps it tied to that window.
            .Owner = Me.ParentForm
            .OraclePath = _OraclePath
            ' The current connection is handed to the dialog and, on OK, taken back from it.
            .OracleDB = _OracleDB
            .ShowDialog()
            ' The outcome is read from FormResult rather than from the ShowDialog return value.
            If .FormResult = System.Windows.Forms.DialogResult.OK Then
                txtOracle.Text = .OraConString.Name
                _SettingName = .OraConString.Name
                _Host = .OraConString.Host
                _User = .OraConString.User
                _Pass = .OraConString.Pass

                ' This may come back as Nothing, and Show_HostList then raises DisConnect instead
                ' of Connect.
                _OracleDB = .OracleDB

                Show_OracleHost = True
            Else
                Show_OracleHost = False
            End If
            ' The dialog is disposed on both the OK and the cancel path.
            .Dispose()
        End With
    End Function
    '|MRComObject
    Private Sub MRComObject(ByRef objCom As Object)
        Try
            If Not objCom Is Nothing Then
                If Marshal.IsComObject(objCom) Then
                    Do While Marshal.ReleaseComObject(objCom) > 0
                    Loop
                End If
            End If
        Catch ex As Exception
        Finally
            objCom = Nothing
        End Try
    End Sub

#End Region

End Class
