''' <summary>
''' Holds program-wide constants for the title, executable names, version and software type, plus
''' two pieces of shared module-level state: tBgw, a snapshot of form settings, and typTable, an
''' array of column descriptors. Any code in the project can read or overwrite both, so their
''' contents are whatever was last assigned to them.
''' </summary>
Module Module1

    '========================================================
    '定数
    '========================================================
    Public Const C_Title As String = "SqlLoader支援"
    Public Const C_ExeFile As String = "SqlLoaderPlus"
    Public Const C_ExeFileS As String = "SLP"
    Public Const C_Version As String = "1.0.0"
    Public Const C_SoftType As mdlSyreza.SoftwareType = mdlSyreza.SoftwareType.Share

    Public Const C_DAT_MAKER As String = "DatMaker"

    '=========================================================
    '構造体
    '=========================================================
    Public Structure typeBgw
        ''' <summary>
        ''' Each field copies a form control's value as noted beside it, so code reading tBgw sees
        ''' plain strings, flags and lists rather than the controls themselves.
        ''' </summary>
        Dim txtBad As String 'BADファイルパス
        Dim chkBat As Boolean 'chkBat.Checked
        Dim chkCtl As Boolean 'chkCtl.Checked
        Dim chkDatMaker As Boolean 'chkDatMaker.Checked
        Dim chkDat As Boolean 'chkDat.Checked
        ''' <summary>
        ''' Because this is a structure holding List references, copying tBgw copies only the
        ''' references, so both copies share and change the same lists.
        ''' </summary>
        Dim lTableName As List(Of String) 'lTableName
        Dim lTableComments As List(Of String) 'lTableComments
        Dim txtTarget As String 'txtTarget.Text
        Dim txtDat As String 'txtDat.Text
        Dim txtLog As String 'txtLog.Text
        Dim txtDsc As String 'txtDsc.Text
        Dim txtFormat_Date As String
        Dim txtFormat_Time As String
        Dim grpMode As String 'grpMode.Controls
        Dim sInfomation As String 'frm.txtInfomation.Text
    End Structure

    Public tBgw As typeBgw

    Public Structure typeTable
        '--------------------------------------------------------------
        'overrides.xml用
        '--------------------------------------------------------------
        Dim COLUMN_NAME As String
        Dim DATA_TYPE As String
        ''' <summary>
        ''' LENGTH is a String like every other field here, so any numeric use needs a conversion
        ''' first.
        ''' </summary>
        Dim LENGTH As String
        Dim CTRL_TYPE As String
        Dim FORMAT As String
        Dim COMMENTS As String
    End Structure

    ''' <summary>
    ''' Declared with no bounds, the array stays Nothing until it is ReDim'd, so reading its
    ''' elements before that throws.
    ''' </summary>
    Public typTable() As typeTable

End Module
