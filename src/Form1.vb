' Edits a device's configuration and its 50 channel records in a form, moving them as hex strings
' between the controls, a serial link (sio) and X1 text files. The settings live in string fields:
' strSysAll (three 64-byte blocks), strSys22, three one-byte flags, a 128-byte hide map and the
' strPreset records. Expand* methods decode these strings into the cmbSettings combos, the
' chkSettings checkboxes and the dgv grid, and Make* methods encode the controls back into the
' same strings. btRead fetches seven blocks and expands them. btWrite re-reads the settings
' blocks, overlays the controls and writes every block back before sending AL~RESTART, while Open
' and Save store the same strings as KEY:value lines and btnFlash sends a .mot image through cpu.
' Form1_Load must build the lookup arrays, controls and combo lists before any Expand call,
' because those calls set SelectedIndex on filled combos.
Imports System.Text.RegularExpressions

Partial Public Class Form1

    ''' <summary>
    ''' Identifies each settings row by name; the value is neither the row's position in
    ''' arSettingsLabel nor a byte offset, so code always goes through GetOrder to reach the row and
    ''' its controls.
    ''' </summary>
    Public Enum item_name
        TX_POWER = 0
        VOL_EXT
        MG_EXT
        VOX_LV
        VOL_VOICE
        BEEP
        CB
        STARTP
        PTT_HOLD
        SIDE_BTN
        VOX
        UC
        SCR_CODE
        SCR_TYPE
        APO
        BS
        EARPHONE_CHECK
        CHILD
        REC
        REC_SILENT
        MG_BODY
        NOISE_SUPPRESS
        TONE_SUPPRESS
        VOICE_LEVELING
        LFIL
        HFIL
        NOT_SUBJECT_SIG
        RX_GAIN
        SKY_EN
        SCAN_TYPE
        DUAL_CH0
        DUAL_CH1
        DUAL_TIMER
        DUAL_SPD
        PRV_CH
        LOWBATT_ALM
        TX_ALM
        NOW_CH
        KEY_LOCK
        DIS_RESET
        DIS_ENTSET1
        DIS_ENTSET2
        VOL_LV
        WEAK_ALM
        ENDP
        BELL
        MELODY
        CUSTOMER_MODE
        CUSTOMER_VOICE_LV
        CUSTOMER_TOUCH_LV
        CUSTOMER_TIME_OUT
        CUSTOMER_KEEP_TM
        PRESET_MODE
        PRESET_CH
        PLAY_LIST
        REC_ERASE
    End Enum

    ''' <summary>
    ''' Each value is a byte index into strHideSetmode, so byte n sits at characters 2n+1..2n+2; for
    ''' example HS_TX_POWER is 24 (characters 49-50) and HS_VOL_VOICE is 112 (characters 225-226).
    ''' HS_NON marks rows that get no checkbox.
    ''' </summary>
    Public Enum hidesettings
        HS_NON = 0
        HS_UC
        HS_SCR_CODE
        HS_SCR_TYPE
        HS_CHILD
        HS_ENABLE_IND
        HS_IND_TARGET
        HS_MY_ID
        HS_MY_GRP
        HS_IND_SW_YOUR_ID
        HS_IND_SW_GRP
        HS_IND_SW_ALL
        HS_EMG_TARGET
        HS_SUB_TARGET
        HS_UD_KEY
        HS_PLAY_LIST
        HS_REC
        HS_REC_ERASE
        HS_REC_SILENT
        HS_RX_SMS_LIST
        HS_SMS_ERASE
        HS_TX_SMS_LIST
        HS_ENABLE_SMS
        HS_SMS_AUTO_DISP
        HS_TX_POWER
        HS_MG_BODY
        HS_MG_EXT
        HS_MG_EMG
        HS_PTT_HOLD
        HS_CB
        HS_VOX
        HS_VOX_LV
        HS_NC
        HS_NOISE_SUPPRESS
        HS_TONE_SUPPRESS
        HS_BCLO
        HS_VOICE_LEVELING
        HS_LFIL
        HS_HFIL
        HS_NOT_SUBJECT_SIG
        HS_SQL
        HS_RX_GAIN
        HS_BELL
        HS_MELODY
        HS_VOICE
        HS_LOWBATT_ALM
        HS_TX_ALM
        HS_WEAK_ALM
        HS_EARPHONE_CHECK
        HS_LAMP
        HS_COLOR
        HS_DIMMER
        HS_CONTRAST2
        HS_DIMMER_RGB
        HS_HIDE
        HS_FREQ_MODE
        HS_SMETER_DISP
        HS_RSSI_DISP
        HS_BEEP
        HS_STARTP
        HS_ENDP
        HS_BS
        HS_APO
        HS_SKY_EN
        HS_SEPARATE
        HS_SPK
        HS_PRV_CH
        HS_SIDE_BTN
        HS_SUB_PTT
        HS_SCAN_TYPE
        HS_SCAN_CH
        HS_VOL_EXT
        HS_VOL_FIX
        HS_VOL_LV
        HS_VOL_MAX
        HS_VOL_MIN
        HS_DUAL_EN
        HS_DUAL_CH0
        HS_DUAL_CH1
        HS_DUAL_TIMER
        HS_DUAL_SPD
        HS_ENABLE_EMG
        HS_ENABLE_EMG_RX
        HS_ALM_SOUND_ONLY
        HS_ALM_EMG_SOUND
        HS_ALM_EMG_SILENT
        HS_ALM_VOICE_TX
        HS_ALM_RX
        HS_ALM_COUNT
        HS_ALM_RESEND
        HS_EMG_BP_IN
        HS_EMG_BP_OUT
        HS_LIS
        HS_LIS_M1AXIS
        HS_LIS_THS0
        HS_LIS_M1TIME
        HS_LIS_THS1
        HS_LIS_REMOCON
        HS_TEMP
        HS_TEMP_H
        HS_TEMP_L
        HS_EN_BK2
        HS_BK2_CH
        HS_BK2_GRP
        HS_BK2_TX_VOL
        HS_BK2_RX_VOL
        HS_DEVICE_INFO
        HS_CUSTOMER_MODE
        HS_CUSTOMER_VOICE_LV
        HS_CUSTOMER_TOUCH_LV
        HS_CUSTOMER_TIME_OUT
        HS_CUSTOMER_KEEP_TM
        HS_VOL_VOICE
    End Enum
    ''' <summary>
    ''' Grid column positions in dgv, by which ExpandCh and MakeCh reach each cell.
    ''' </summary>
    Public Enum cell
        chNumber=0
        uc
        scrCode
        scrType
        vox
    End Enum

    ''' <summary>
    ''' Baud rate set on sio before every read, write and flash exchange.
    ''' </summary>
    Const BR_NML As Integer = 115200
    Dim blSkipChangedModel As Boolean
    ''' <summary>
    ''' Holds the image that btnOpenMOT opens and btnFlash sends; its default indexer returns the
    ''' image byte at an address.
    ''' </summary>
    Dim cpu As New RX113_CPU
    ''' <summary>
    ''' Lookup lists whose array index is the stored number: strUC has 512 entries (index 0 is "オフ",
    ''' then 001..511) and strScrCode has 32768; ExpandCh and ExpandSettings turn a decoded number
    ''' into a SelectedIndex or cell text through them, and MakeCh searches them to turn cell text
    ''' back into the number.
    ''' </summary>
    Dim strUC(511) As String
    Dim strScrCode(32767) As String
    Dim strScrType(15) As String
    Dim strPow(3) As String
    Dim strVox(3) As String
    ''' <summary>
    ''' Index is channel number minus one: CH01..CH30 at 0..29, with 30..34 for the 上空 channels, so
    ''' each entry sits one position lower than the same text in arChAssign.
    ''' </summary>
    Dim strChNumberDP(34) As String
    ''' <summary>
    ''' Record 0 is the preset record shown in the combos, 1..50 are grid rows; each is 32 hex
    ''' characters (16 bytes) and must already be that long before MakeCh, because a Mid assignment
    ''' overwrites in place and never lengthens a string.
    ''' </summary>
    Dim strPreset(50) As String

    ''' <summary>
    ''' Working copies of the device blocks as hex text: strSys, strSys1 and strSys2 are 128
    ''' characters (64 bytes) each and together form the start of strSysAll; the *Min strings hold,
    ''' per byte offset, the minimum subtracted from a stored byte to get a combo index.
    ''' </summary>
    Dim strSys As String
    Dim strSys1 As String
    Dim strSys2 As String
    Dim strSys22 As String
    Dim strSysAll As String
    Dim strSysMin As String
    Dim strSys1Min As String
    Dim strSys2Min As String
    Dim strMinAll As String

    ''' <summary>
    ''' Defaults assigned in Form1_Load; strSysAllX1 is the fallback ExpandSettingsSub copies into
    ''' strSysAll when a stored byte is out of range, and strMinAllX1 is copied into strMinAll
    ''' before every expand or make pass.
    ''' </summary>
    Dim strSysX1 As String
    Dim strSys1X1 As String
    Dim strSys2X1 As String
    Dim strSys22X1 As String
    Dim strSysAllX1 As String
    Dim strSysMinX1 As String
    Dim strSys1MinX1 As String
    Dim strSys2MinX1 As String
    Dim strMinAllX1 As String

    ''' <summary>
    ''' strHideSetmode is 256 hex characters, one byte per hidesettings value, where "A5" means the
    ''' row's checkbox is cleared; the three Dis strings are the two-character flags "00" or "01".
    ''' </summary>
    Dim strHideSetmode As String
    Dim strDisReset As String
    Dim strDisEntSet As String
    Dim strDisEntEzSet As String

    ''' <summary>
    ''' Either empty or " [path]" after a file open or save; cleared again after a device read.
    ''' </summary>
    Dim TITLE_FILE_NAME As String
    Dim strClip As String = ""
    ''' <summary>
    ''' Shared reply buffer for btWrite and btnFlash; btRead declares its own local of the same name
    ''' instead.
    ''' </summary>
    Dim strRx As String

    ''' <summary>
    ''' One slot per arSettingsLabel row, all three arrays using the row position (the "order") as
    ''' index; only the first 53 slots are filled by PutControls.
    ''' </summary>
    Dim cmbSettings(103) As ComboBox
    Dim chkSettings(103) As System.Windows.Forms.CheckBox
    Dim lblSettings(103) As System.Windows.Forms.Label

    ''' <summary>
    ''' Row columns: 0 the item_name, 1 the label text, 2 the byte offset into strSysAll (999 means
    ''' the value is handled elsewhere, 9999 also hides the combo), 3 the hidesettings byte index.
    ''' Row position decides the on-screen layout in PutControls, so reordering rows moves controls
    ''' and renumbers the labels.
    ''' </summary>
    Public arSettingsLabel As Array = New Object(,) {
        {item_name.TX_POWER, "送信出力", 14, hidesettings.HS_TX_POWER},
        {item_name.VOL_EXT, "外部音量", 91, hidesettings.HS_VOL_EXT},
        {item_name.MG_EXT, "外部マイク感度", 171, hidesettings.HS_MG_EXT},
        {item_name.VOX_LV, "VOX動作レベル", 80, hidesettings.HS_VOX_LV},
        {item_name.VOL_VOICE, "ガイダンス音量", 115, hidesettings.HS_VOL_VOICE},
        {item_name.BEEP, "ビープ音量", 5, hidesettings.HS_BEEP},
        {item_name.CB, "コールバック", 47, hidesettings.HS_CB},
        {item_name.ENDP, "エンドピー", 30, hidesettings.HS_ENDP},
        {item_name.STARTP, "PTTビープ", 23, hidesettings.HS_STARTP},
        {item_name.PTT_HOLD, "PTTホールド", 20, hidesettings.HS_PTT_HOLD},
        {item_name.SIDE_BTN, "短縮キー動作", 189, hidesettings.HS_SIDE_BTN},
        {item_name.CUSTOMER_MODE, "接客モード", 119, hidesettings.HS_CUSTOMER_MODE},
        {item_name.PLAY_LIST, "録音ﾃﾞｰﾀ再生", 9999, hidesettings.HS_PLAY_LIST},
        {item_name.CUSTOMER_VOICE_LV, "ボイスの感度", 120, hidesettings.HS_CUSTOMER_VOICE_LV},
        {item_name.CUSTOMER_TOUCH_LV, "タッチの感度", 121, hidesettings.HS_CUSTOMER_TOUCH_LV},
        {item_name.CUSTOMER_TIME_OUT, "接客切り忘れ", 122, hidesettings.HS_CUSTOMER_TIME_OUT},
        {item_name.CUSTOMER_KEEP_TM, "ﾎﾞｲｽの保持時間", 123, hidesettings.HS_CUSTOMER_KEEP_TM},
        {item_name.VOX, "VOX動作", 10, hidesettings.HS_VOX},
        {item_name.UC, "ユーザーコード", 999, hidesettings.HS_UC},
        {item_name.SCR_CODE, "秘話コード", 999, hidesettings.HS_SCR_CODE},
        {item_name.SCR_TYPE, "秘話タイプ", 62, hidesettings.HS_SCR_TYPE},
        {item_name.APO, "ｵｰﾄﾊﾟﾜｰｵﾌ", 6, hidesettings.HS_APO},
        {item_name.BS, "ﾊﾞｯﾃﾘｰｾｰﾌﾞ", 7, hidesettings.HS_BS},
        {item_name.EARPHONE_CHECK, "ｲﾔﾎﾝ断線検出", 186, hidesettings.HS_EARPHONE_CHECK},
        {item_name.CHILD, "親機子機切替", 143, hidesettings.HS_CHILD},
        {item_name.REC, "録音動作", 177, hidesettings.HS_REC},
        {item_name.REC_ERASE, "録音ﾃﾞｰﾀ消去", 9999, hidesettings.HS_REC_ERASE},
        {item_name.REC_SILENT, "録音停止時間", 178, hidesettings.HS_REC_SILENT},
        {item_name.MG_BODY, "内部ﾏｲｸ感度", 130, hidesettings.HS_MG_BODY},
        {item_name.NOISE_SUPPRESS, "ﾉｲｽﾞ抑制機能", 159, hidesettings.HS_NOISE_SUPPRESS},
        {item_name.TONE_SUPPRESS, "ﾄｰﾝ抑制機能", 161, hidesettings.HS_TONE_SUPPRESS},
        {item_name.VOICE_LEVELING, "音量一定化", 50, hidesettings.HS_VOICE_LEVELING},
        {item_name.LFIL, "低音域抑制", 70, hidesettings.HS_LFIL},
        {item_name.HFIL, "高音域抑制", 71, hidesettings.HS_HFIL},
        {item_name.NOT_SUBJECT_SIG, "対象外受信", 81, hidesettings.HS_NOT_SUBJECT_SIG},
        {item_name.RX_GAIN, "受信ゲイン", 156, hidesettings.HS_RX_GAIN},
        {item_name.SKY_EN, "上空用CH受信", 40, hidesettings.HS_SKY_EN},
        {item_name.SCAN_TYPE, "ｽｷｬﾝﾀｲﾌﾟ", 157, hidesettings.HS_SCAN_TYPE},
        {item_name.DUAL_CH0, "DUALメインCH", 35, hidesettings.HS_DUAL_CH0},
        {item_name.DUAL_CH1, "DUALサブCH", 36, hidesettings.HS_DUAL_CH1},
        {item_name.DUAL_TIMER, "DUAL再開時間設定", 37, hidesettings.HS_DUAL_TIMER},
        {item_name.DUAL_SPD, "CH切替間隔", 42, hidesettings.HS_DUAL_SPD},
        {item_name.PRV_CH, "ﾌﾟﾗｲﾍﾞｰﾄCH", 191, hidesettings.HS_PRV_CH},
        {item_name.LOWBATT_ALM, "減電池警告", 41, hidesettings.HS_LOWBATT_ALM},
        {item_name.TX_ALM, "送信制限警告", 18, hidesettings.HS_TX_ALM},
        {item_name.PRESET_MODE, "運用モード", 118, hidesettings.HS_NON},
        {item_name.PRESET_CH, "ﾌﾟﾘｾｯﾄﾁｬﾝﾈﾙ", 117, hidesettings.HS_NON},
        {item_name.NOW_CH, "通常チャンネル", 9, hidesettings.HS_NON},
        {item_name.VOL_LV, "音量", 11, hidesettings.HS_NON},
        {item_name.KEY_LOCK, "キーロック状態", 13, hidesettings.HS_NON},
        {item_name.DIS_RESET, "リセット動作", 999, hidesettings.HS_NON},
        {item_name.DIS_ENTSET1, "標準ｾｯﾄﾓｰﾄﾞ", 999, hidesettings.HS_NON},
        {item_name.DIS_ENTSET2, "詳細ｾｯﾄﾓｰﾄﾞ", 999, hidesettings.HS_NON}
    }
    ''' <summary>
    ''' Default records for strPreset, index 0 being the preset record; RefreshControls copies them
    ''' in, and rows whose first byte is not A6, such as the all-F ones, fail ExpandCh's marker
    ''' check and display as index 0 in every column.
    ''' </summary>
    Public arPresetDef As Array = New String() {
        "A6010300000000000000000000000000",
        "A6040300B00000000000000000000000",
        "A6160300060000000000000000000000",
        "A6090300030100000000000000000000",
        "A6120300A30100000000000000000000",
        "A6150300F60100000000000000000000",
        "A6010300810100000000000000000000",
        "A6170300080000000000000000000000",
        "A60E0300D90000000000000000000000",
        "A6060300F90100000000000000000000",
        "A6020300980000000000000000000000",
        "A61E0300030000000000000000000000",
        "A60A0300450100000000000000000000",
        "A61A0300C40000000000000000000000",
        "A60C030000004A730000000000000000",
        "A6100300000081440000000000000000",
        "A61903000000E7640000000000000000",
        "A60703000000DE200000000000000000",
        "A60D030000008B360000000000000000",
        "A6080300260000000002000000000000",
        "A6130300360100000002000000000000",
        "A61C03000000FF4D0002000000000000",
        "A60303006A0000000003000000000000",
        "A6110300ED0100000003000000000000",
        "A61403000000144F0003000000000000",
        "A60E03000B0000000001000000000000",
        "A60503006B0100000001000000000000",
        "A61B0300260100000001000000000000",
        "A60B0300C50100000001000000000000",
        "A618030000003B450001000000000000",
        "A61D03000000AB700001000000000000",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF",
        "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF"
    }
    ''' <summary>
    ''' Index equals the channel byte of a record; entry 0 ("無効") is never produced by a record that
    ''' passes ExpandCh's checks, only by its failure path, and MakeCh writes it back as 00.
    ''' </summary>
    Public arChAssign As Array = New String() {
        "無効", "CH1", "CH2", "CH3", "CH4", "CH5", "CH6", "CH7", "CH8", "CH9",
        "CH10", "CH11", "CH12", "CH13", "CH14", "呼出CH15", "CH16", "CH17", "CH18", "CH19",
        "CH20", "CH21", "CH22", "CH23", "CH24", "CH25", "CH26", "CH27", "CH28", "CH29",
        "CH30", "上空S1", "上空S2", "上空S3", "上空S4", "上空S5"
    }
    ''' <summary>
    ''' Stores the selected port into My.Settings.comm whenever the form loses activation;
    ''' Form1_Load reads it back to preselect the port.
    ''' </summary>
    Private Sub Form1_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        My.Settings.comm = cmbCom.SelectedItem
    End Sub

    ''' <summary>
    ''' Builds lookup lists, then controls, combo contents and finally expanded defaults; the order
    ''' matters because each Expand call sets SelectedIndex, which needs both the control and its
    ''' items to exist.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        blSkipChangedModel = True

        ' Index 0 is off and the rest are zero-padded, e.g. 42 becomes "00042"; the same text is
        ' what MakeCh later matches in grid cells.
        strScrCode(0) = "オフ"
        For i = 1 To strScrCode.Length - 1
            strScrCode(i) = Format(i, "00000")
        Next
        strUC(0) = "オフ"
        For i = 1 To 511
            strUC(i) = Format(i, "000")
        Next
        strScrType(0) = "標準秘話"
        For i = 1 To 15
            strScrType(i) = "強化秘話" + Format(i, "00")
        Next
        strPow(0) = "送信禁止"
        strPow(1) = "1W"
        strPow(2) = "2W"
        strPow(3) = "5W"
        strVox(0) = "オフ"
        strVox(1) = "通常VOX動作"
        strVox(2) = "送信開始時PTTｷｰ"
        strVox(3) = "送信終了時PTTｷｰ"
        ' CH01..CH30 for indexes 0..29, with 14 then renamed to match arChAssign(15); the loop
        ' below gives 上空S1..S5 at 30..34.
        For i = 0 To 29
            strChNumberDP(i) = "CH" + Format(i + 1, "00")
        Next i
        strChNumberDP(14) = "呼出CH15"
        For i = 30 To 34
            strChNumberDP(i) = "上空S" + Format(i + 1 - 30, "0")
        Next

        Me.Height = 515
        Dim dname As String
        ' Lists the serial ports present now; the first one is selected so sio has a port even
        ' without a saved one.
        For Each dname In My.Computer.Ports.SerialPortNames
            cmbCom.Items.Add(dname)
        Next

        If cmbCom.Items.Count > 0 Then
            cmbCom.SelectedIndex = 0
        End If
        ' Restores the last port used and hands it to sio; later changes go through
        ' cmbCom_SelectedIndexChanged.
        cmbCom.SelectedItem = My.Settings.comm
        sio.COMM = cmbCom.SelectedItem

        ' Default 64-byte blocks as hex text; strSys22X1 is a separate 64-byte block holding,
        ' among others, the UC and SCR_CODE words.
        strSysX1 = "A5020608010200000001000A000003000100010100000003060006000000001E0000000102050000000105008905000001010105070100960000000001000000"
        strSys1X1 = "A500001000200000000001010400000104000001010000000000000104040004140001000000010100000001000000000A000F02010100000401030300000000"
        strSys2X1 = "A502010000FF000000000002000005000000010100040000000000FF000004010000000001000000000000050517170117000200005D5D5D0A00010008010101"
        ' 384 characters in all, the three blocks laid end to end, matching the offsets in
        ' arSettingsLabel column 2.
        strSysAllX1 = strSysX1 + strSys1X1 + strSys2X1
        strSys22X1 = "5AA5010000000000E40CFF032C013200F40100002C010100BC022602EA01EA01"

        strSysMinX1 = "00000001010000000001000000000000010000000000000000000000000000010000000101010000000005000901000001010100000100000000000000000000"
        strSys1MinX1 = "00000000000000000000010101000000010000010100000000000000000000011400010000000100000000000000000001000001000100000100010100FFFFFF"
        strSys2MinX1 = "00000000000000000000000000000000000001010002000000000001000002000000000000000000000000000000000001000000000000000000000001010101"
        strMinAllX1 = strSysMinX1 + strSys1MinX1 + strSys2MinX1

        ' strDisEntEzSet is left unset here; it compares unequal to "01", so ExpandDisEntEzSet
        ' selects index 0 for it.
        strDisReset = "00"
        strDisEntSet = "00"

        ' The working strings start as defaults so the form shows sensible values before any read
        ' or file open.
        strSys = strSysX1
        strSys1 = strSys1X1
        strSys2 = strSys2X1
        strSysAll = strSysAllX1
        strSys22 = strSys22X1
        strSysMin = strSysMinX1
        strSys1Min = strSys1MinX1
        strSys2Min = strSys2MinX1
        strMinAll = strMinAllX1

        ' PutControls must run before anything indexes cmbSettings; RefreshControls runs while the
        ' combos are still empty, which is fine because its InitChData calls use ch 1..50 and
        ' touch only the grid.
        PutControls()
        ' Only these two combos recolor the checkbox labels; changes in the other combos fire
        ' nothing here.
        AddHandler cmbSettings(GetOrder(item_name.CUSTOMER_MODE)).SelectedIndexChanged, AddressOf cmb_Changed
        AddHandler cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndexChanged, AddressOf cmb_Changed
        RefreshControls()
        InitSetmodeCombobox()

        blSkipChangedModel = False

        ' These lists are what grid cells show and what MakeCh searches when converting a cell
        ' back to its stored number.
        uc.Items.AddRange(strUC)
        scrCode.Items.AddRange(strScrCode)
        scrType.Items.AddRange(strScrType)
        For Each dname In arChAssign
            chNumber.Items.Add(dname)
        Next

        vox.Items.AddRange(strVox)

        ' Shows the default strings; after this point every control holds a valid index.
        ExpandSettings()
        ExpandDisReset()
        ExpandDisEntEzSet()
        ExpandDisEntSet()

        dgv.TopLeftHeaderCell.Value = "CH"
        dgv.RowHeadersWidth = 100
        dgv.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dgv.RowHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft

        TabControl1.Width = 1085
        TabControl1.Height = 650
        cmbCom.Left = TabControl1.Left + TabControl1.Width + 10
        cmbCom.Top = 153
        btRead.Left = cmbCom.Left
        btRead.Top = 190
        btWrite.Left = cmbCom.Left
        btWrite.Top = 260

        Me.Width = TabControl1.Width + 120
        Me.Height = 745

        pbar.Width = TabControl1.Width - (pbar.Left - TabControl1.Left) - 100

        ' Removes the TabStrings page from view and selects the second tab.
        TabControl1.TabPages.Remove(TabStrings)
        TabControl1.SelectedIndex = 1
        Me.Text = Me.GetType().Assembly.GetName().Name + " " + TITLE_FILE_NAME

        'ここから富山用
        txtDistributor2.Left = 1062
        txtDistributor2.Top = 29
        txtDistributor2.Top = 4

        ' 256 characters with no "A5" anywhere, so expanding this map would leave every checkbox
        ' checked.
        strHideSetmode = ""
        Do While Len(strHideSetmode) < 256
            strHideSetmode = strHideSetmode + "F"
        Loop
        ' The match decides visibility of the CSM, SER, version, receipt and flash controls, and
        ' that visibility later decides whether btRead, btWrite and Save exchange those fields at
        ' all.
        If Regex.IsMatch(txtDistributor.Text, "^\*(bralera)?dalvolix") Then
            Call SetSybenexControl(True)
        Else
            Call SetSybenexControl(False)
        End If


        ' With this exact text the device controls are hidden, so only file open and save remain,
        ' and the first combo and the uc list get a distinct look.
        If Regex.IsMatch(txtDistributor.Text, "^データ作成ツール$") Then
            WriteToolStripMenuItem.Visible = False
            btRead.Visible = False
            btWrite.Visible = False
            cmbCom.Visible = False
            cmbSettings(0).FlatStyle = FlatStyle.Popup
            cmbSettings(0).BackColor = Color.Red
            uc.FlatStyle = FlatStyle.Flat

        End If

        Me.Text = Me.GetType().Assembly.GetName().Name + " "
        Me.ActiveControl = TabControl1

    End Sub

    ''' <summary>
    ''' Shows or hides the CSM, SER, version, receipt and .mot flashing controls as one group.
    ''' </summary>
    Private Sub SetSybenexControl(ByVal val As Boolean)
        lblCSM.Visible = val
        lblSER.Visible = val
        lblVer.Visible = val
        lblReceiptNo.Visible = val
        txtCSM.Visible = val
        txtSER.Visible = val
        txtVer.Visible = val
        txtReceiptNo.Visible = val
        btCSMclear.Visible = val
        btSERclear.Visible = val
        btnOpenMOT.Visible = val
        txtMOT.Visible = val
        btnFlash.Visible = val
        txtFlash.Visible = val
    End Sub


    ''' <summary>
    ''' In the same exact-text mode, colors each cell the pointer enters; the colors are never
    ''' reset, so visited cells stay marked.
    ''' </summary>
    Private Sub dgv_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellMouseEnter
        If Regex.IsMatch(txtDistributor.Text, "^データ作成ツール$") Then
            If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                dgv(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Red
                dgv(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = Color.Blue

            End If
        End If
    End Sub

    Private Sub dgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgv.CellPainting
    End Sub

    ''' <summary>
    ''' Replaces one record with its default and shows it; for ch 0 the values go into the combos
    ''' instead of the grid.
    ''' </summary>
    Private Sub InitChData(ByVal ch As Integer)

        strPreset(ch) = arPresetDef(ch)
        ExpandCh(ch)

    End Sub

    ''' <summary>
    ''' Creates a checkbox, a label and a combo per arSettingsLabel row on a grid of eight
    ''' 130-pixel-wide columns and 50-pixel rows; the checkbox and label share a position because
    ''' RefreshControls shows only one of them.
    ''' </summary>
    Private Sub PutControls()
        Dim Now_col As Integer
        Dim Now_raw As Integer

        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1

            cmbSettings(order) = New ComboBox
            chkSettings(order) = New System.Windows.Forms.CheckBox
            lblSettings(order) = New System.Windows.Forms.Label

            If order < arSettingsLabel.GetLength(0) Then

                ' Rows 0-12 fill slots 0-12 numbered 1-13; rows 13-44 skip to slot 24 and restart
                ' numbering at 1 (row 13 is slot 24, text "1."); rows 45-48 start at slot 64 and
                ' rows 49 on at slot 80. Rows from 45 on are all HS_NON, so their checkbox text,
                ' which keeps the last number, is never shown.
                If order < 13 Then
                    Now_col = order
                    Now_raw = order + 1
                ElseIf order < 45 Then
                    Now_col = order + 11
                    Now_raw = order - 12
                ElseIf order < 49 Then
                    Now_col = order + 19
                Else
                    Now_col = order + 31
                End If

                With chkSettings(order)
                    .Font = New System.Drawing.Font("ＭＳ ゴシック", 9, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
                    .Text = Now_raw & "." & arSettingsLabel(order, 1)
                    .Size = New System.Drawing.Size(120, 20)
                    ' Slot 24, for example, gives x = 20 + 130 × (24 mod 8) = 20 and y = 15 + 3 ×
                    ' 50 = 165, with the combo 20 pixels lower at 185.
                    .Location = New System.Drawing.Point(20 + (chkSettings(order).Size.Width + 10) * (Now_col Mod 8), 15 + (Now_col \ 8) * 50)
                    .TabStop = False
                    .Checked = True
                End With

                With lblSettings(order)
                    .Font = New System.Drawing.Font("ＭＳ ゴシック", 9, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
                    .Text = arSettingsLabel(order, 1)
                    .Size = New System.Drawing.Size(120, 20)
                    .Location = New System.Drawing.Point(20 + (lblSettings(order).Size.Width + 10) * (Now_col Mod 8), 15 + (Now_col \ 8) * 50)
                    .TabStop = False
                End With

                With cmbSettings(order)
                    .Font = New System.Drawing.Font("ＭＳ ゴシック", 9, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
                    .Size = New System.Drawing.Size(120, 20)
                    .Text = ""
                    .Location = New System.Drawing.Point(20 + (cmbSettings(order).Size.Width + 10) * (Now_col Mod 8), 35 + (Now_col \ 8) * 50)
                    .TabStop = False
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    ' Rows marked 9999 keep their checkbox but have no visible combo, and
                    ' ExpandSettingsSub and MakeSettingsSub skip them.
                    If arSettingsLabel(order, 2) = 9999 Then 'PLAY_LIST
                        .Visible = False
                    End If
                End With

            End If

            ' Adding a control to a second container moves it, so each combo ends up on
            ' TabSettings beside its checkbox and label.
            TabCH.Controls.Add(cmbSettings(order))
            TabSettings.Controls.Add(cmbSettings(order))
            TabSettings.Controls.Add(chkSettings(order))
            TabSettings.Controls.Add(lblSettings(order))

        Next
    End Sub
    ''' <summary>
    ''' Ensures the grid has 50 rows filled from arPresetDef, resets the preset record, and shows
    ''' either the label or the checkbox for each settings row.
    ''' </summary>
    Private Sub RefreshControls()

        Dim ch As Integer

        ' While dgv is hidden, GridCellEnter1 returns early, so adding rows does not send F4
        ' keystrokes.
        dgv.Visible = False
        If dgv.RowCount <> 50 Then
            dgv.Rows.Clear()
            For ch = 1 To 50
                dgv.Rows.Add()
                dgv.Rows(ch - 1).HeaderCell.Value = ch.ToString()
                InitChData(ch)
            Next
        End If
        dgv.Visible = True

        ' The preset record is reset without being expanded, so the combos keep their current
        ' values.
        strPreset(0) = arPresetDef(0)
        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1

            ' Rows without a hide byte show a plain label; the others show the checkbox whose
            ' state MakeHideSetmode writes into strHideSetmode.
            If arSettingsLabel(order, 3) = hidesettings.HS_NON Then
                lblSettings(order).Visible = True
                chkSettings(order).Visible = False
            Else
                lblSettings(order).Visible = False
                chkSettings(order).Visible = True
            End If

        Next

    End Sub

    ''' <summary>
    ''' Recolors both checkbox groups from the current selections whatever the sender is: red for
    ''' the five customer rows when CUSTOMER_MODE is not off, green for SCR_CODE and SCR_TYPE when
    ''' SCR_CODE is not off.
    ''' </summary>
    Private Sub cmb_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cmb As ComboBox = TryCast(sender, ComboBox)
        If cmb IsNot Nothing Then

            If cmbSettings(GetOrder(item_name.CUSTOMER_MODE)).SelectedIndex > 0 Then
                chkSettings(GetOrder(item_name.CUSTOMER_MODE)).ForeColor = Color.Red
                chkSettings(GetOrder(item_name.CUSTOMER_VOICE_LV)).ForeColor = Color.Red
                chkSettings(GetOrder(item_name.CUSTOMER_TOUCH_LV)).ForeColor = Color.Red
                chkSettings(GetOrder(item_name.CUSTOMER_TIME_OUT)).ForeColor = Color.Red
                chkSettings(GetOrder(item_name.CUSTOMER_KEEP_TM)).ForeColor = Color.Red
            Else
                chkSettings(GetOrder(item_name.CUSTOMER_MODE)).ForeColor = Color.Black
                chkSettings(GetOrder(item_name.CUSTOMER_VOICE_LV)).ForeColor = Color.Black
                chkSettings(GetOrder(item_name.CUSTOMER_TOUCH_LV)).ForeColor = Color.Black
                chkSettings(GetOrder(item_name.CUSTOMER_TIME_OUT)).ForeColor = Color.Black
                chkSettings(GetOrder(item_name.CUSTOMER_KEEP_TM)).ForeColor = Color.Black
            End If

            If cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndex > 0 Then
                chkSettings(GetOrder(item_name.SCR_CODE)).ForeColor = Color.Green
                chkSettings(GetOrder(item_name.SCR_TYPE)).ForeColor = Color.Green
            Else
                chkSettings(GetOrder(item_name.SCR_CODE)).ForeColor = Color.Black
                chkSettings(GetOrder(item_name.SCR_TYPE)).ForeColor = Color.Black
            End If

        End If
    End Sub


    ''' <summary>
    ''' Fills every settings combo; an item's position is the value stored on the device minus that
    ''' byte's minimum, so inserting or reordering items changes what gets written.
    ''' </summary>
    Private Sub InitSetmodeCombobox()

        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1
            ' Paired with the EndUpdate loop at the end, so no combo redraws while being refilled.
            cmbSettings(order).BeginUpdate()
            cmbSettings(order).Items.Clear()
        Next

        cmbSettings(GetOrder(item_name.UC)).Items.AddRange(strUC)
        cmbSettings(GetOrder(item_name.SCR_CODE)).Items.AddRange(strScrCode)
        cmbSettings(GetOrder(item_name.SCR_TYPE)).Items.AddRange(strScrType)
        cmbSettings(GetOrder(item_name.VOX)).Items.AddRange(strVox)

        Dim ary() As String

        'CHILD
        ary = {"親機", "子機"}
        For Each buffer As String In ary
            cmbSettings(GetOrder(item_name.CHILD)).Items.Add(buffer)
        Next

        'CUSTOMER_MODE
        ary = {"オフ", "ハンド", "タッチ", "ボイス"}
        For Each buffer As String In ary
            cmbSettings(GetOrder(item_name.CUSTOMER_MODE)).Items.Add(buffer)
        Next

        ' One shared off/on list for nine different settings, all stored as 0 or 1 above their
        ' minimum.
        ary = {"オフ", "オン"}
        For Each buffer As String In ary
            cmbSettings(GetOrder(item_name.REC)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.PTT_HOLD)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.NOISE_SUPPRESS)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.TONE_SUPPRESS)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.NOT_SUBJECT_SIG)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.TX_ALM)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.EARPHONE_CHECK)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.BS)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.SKY_EN)).Items.Add(buffer)
        Next

        ary = {"許可する", "禁止する"}
        For Each buffer As String In ary
            cmbSettings(GetOrder(item_name.DIS_RESET)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.DIS_ENTSET1)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.DIS_ENTSET2)).Items.Add(buffer)
        Next

        ' REC_SILENT
        ary = {"1秒", "5秒", "10秒", "20秒", "30秒"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.REC_SILENT)).Items.Add(buffer)
        Next

        'PRESET_MODE
        ary = {"チャンネルモード", "プリセットモード"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.PRESET_MODE)).Items.Add(buffer)
        Next

        'TX_POWER
        cmbSettings(GetOrder(item_name.TX_POWER)).Items.AddRange(strPow)

        ary = {"低い(-6dB)", "標準(+3dB)", "高い(+9dB)"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.MG_BODY)).Items.Add(buffer)
        Next

        ary = {"低い", "標準", "高い"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.CUSTOMER_TOUCH_LV)).Items.Add(buffer)
        Next

        ary = {"最小(-15dB)", "-4(-12dB)", "-3(-9dB)", "-2(-6dB)", "-1(-3dB)", "標準(0dB)", "+1(+3dB)", "+2(+6dB)", "+3(+9dB)", "最大(+12dB)"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.MG_EXT)).Items.Add(buffer)
        Next

        ary = {"1:大声で動作", "2", "3", "4", "5", "6", "7:小声で動作"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.VOX_LV)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.CUSTOMER_VOICE_LV)).Items.Add(buffer)
        Next

        ary = {"オフ", "大音抑制", "小音増幅弱", "小音増幅強"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.VOICE_LEVELING)).Items.Add(buffer)
        Next

        ary = {"オフ", "抑制レベル弱", "抑制レベル強"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.LFIL)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.HFIL)).Items.Add(buffer)
        Next

        ary = {"高い", "低い"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.RX_GAIN)).Items.Add(buffer)
        Next

        ary = {"オフ", "1回のみ", "30秒ごと", "1分ごと", "2分ごと", "5分ごと", "10分ごと"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.LOWBATT_ALM)).Items.Add(buffer)
        Next

        ary = {"オフ", "低音レベル1", "高音レベル1", "低音レベル2", "高音レベル2", "低音レベル3", "高音レベル3"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.STARTP)).Items.Add(buffer)
            cmbSettings(GetOrder(item_name.ENDP)).Items.Add(buffer)
        Next

        ary = {"オフ", "30分", "1時間", "2時間", "3時間", "4時間", "5時間", "6時間"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.APO)).Items.Add(buffer)
        Next


        cmbSettings(GetOrder(item_name.PRV_CH)).Items.AddRange(strChNumberDP)
        cmbSettings(GetOrder(item_name.DUAL_CH0)).Items.AddRange(strChNumberDP)
        cmbSettings(GetOrder(item_name.DUAL_CH1)).Items.AddRange(strChNumberDP)
        cmbSettings(GetOrder(item_name.NOW_CH)).Items.AddRange(strChNumberDP)

        ary = {"CHダウン", "PTT", "送信出力切替", "最終録音再生", "プライベートCH", "ｽｷｬﾝのｵﾝ･ｵﾌ", "ﾃﾞｭｱﾙのｵﾝ･ｵﾌ", "ucのｵﾝ･ｵﾌ", "秘話ｺｰﾄﾞのｵﾝ･ｵﾌ"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.SIDE_BTN)).Items.Add(buffer)
        Next

        ' SCAN_TYPE
        ary = {"ビジー", "タイマー5秒", "タイマー10秒", "タイマー20秒", "タイマー30秒", "タイマー60秒"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.SCAN_TYPE)).Items.Add(buffer)
        Next

        ' CUSTOMER_TIME_OUT
        ary = {"5秒", "10秒", "15秒", "30秒", "60秒"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.CUSTOMER_TIME_OUT)).Items.Add(buffer)
        Next

        ' VOL_EXT
        ary = {"小", "中", "大"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.VOL_EXT)).Items.Add(buffer)
        Next

        ' 33 numeric items, so index equals the volume number 0..32.
        For i = 0 To 32
            cmbSettings(GetOrder(item_name.VOL_LV)).Items.Add(i)
        Next

        For i = 1 To 10
            cmbSettings(GetOrder(item_name.DUAL_TIMER)).Items.Add(i & "秒")
        Next

        For i = 0 To 4
            cmbSettings(GetOrder(item_name.BEEP)).Items.Add(i)
        Next

        ' Index 0 is off and indexes 1..5 hold the numbers 1..5; CUSTOMER_KEEP_TM gets 1..5
        ' seconds at indexes 0..4.
        cmbSettings(GetOrder(item_name.CB)).Items.Add("オフ")
        For i = 1 To 5
            cmbSettings(GetOrder(item_name.CB)).Items.Add(i)
            cmbSettings(GetOrder(item_name.CUSTOMER_KEEP_TM)).Items.Add(i & "秒")
        Next

        For i = 1 To 4
            cmbSettings(GetOrder(item_name.VOL_VOICE)).Items.Add(i)
        Next

        For i = 1 To 50
            cmbSettings(GetOrder(item_name.PRESET_CH)).Items.Add(i)
        Next

        ' i is a Double here; the extra 0.01 keeps 2.0 inside the range despite rounding in the
        ' 0.1 steps, giving 16 items from "0.5秒" to "2.0秒".
        For i = 0.5 To 2 + 0.01 Step 0.1
            cmbSettings(GetOrder(item_name.DUAL_SPD)).Items.Add(Format(i, "0.0") & "秒")
        Next

        ary = {"オフ", "オン", "オン(解除不可)"}
        For Each buffer In ary
            cmbSettings(GetOrder(item_name.KEY_LOCK)).Items.Add(buffer)
        Next

        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1
            cmbSettings(order).EndUpdate()
        Next
    End Sub

    ''' <summary>
    ''' Disables the inputs during serial work so a second operation cannot start; every device
    ''' handler restores them in its Final block.
    ''' </summary>
    Private Sub SetControl(ByVal val As Boolean)
        WriteToolStripMenuItem.Enabled = val
        FileToolStripMenuItem.Enabled = val
        btRead.Enabled = val
        btWrite.Enabled = val
        btChkAll.Enabled = val
        TabControl1.Enabled = val
        cmbCom.Enabled = val
    End Sub

    ''' <summary>
    ''' Record address for channel ch, 16 bytes apart, as four hex digits: ch 0 gives "1300", ch 50
    ''' gives &amp;H1300 + &amp;H320 = "1620".
    ''' </summary>
    Private Function MakeChAdr(ByVal baseAdr As Long, ByVal ch As Integer) As String
        MakeChAdr = Hex(baseAdr + &H10 * ch)
        Do While MakeChAdr.Length < 4
            MakeChAdr = "0" + MakeChAdr
        Loop
    End Function

    ''' <summary>
    ''' Handshake, model check, optional identity fields, then seven block reads, each rejected
    ''' unless its reply has the exact expected length; any failure jumps to Err1 and leaves the
    ''' strings read so far in place.
    ''' </summary>
    Private Sub btRead_Click(sender As Object, e As EventArgs) Handles btRead.Click
        Dim i As Integer
        Dim strRx As String

        SetControl(False)
        sio.BAUD_RATE = BR_NML
        ' Up to ten tries to get "OK"; if none arrives the loop runs out and VB leaves i at 10,
        ' which is the test below.
        For i = 0 To 9
            strRx = sio.SioSendData("AL~LCDX ", 100)
            If String.IsNullOrEmpty(strRx) Then
                'nop
            ElseIf strRx = "OK" Then
                Exit For
            End If
        Next
        If i = 10 Then
            GoTo Err1
        End If

        ' "Locked" jumps to Err2, which skips the generic ERROR box because the user has already
        ' been told to unlock.
        strRx = sio.SioSendData("AL~DJ-DPX1 ", 100)
        If String.IsNullOrEmpty(strRx) Then
            GoTo ERR1
        ElseIf strRx = "Locked" Then
            MsgBox("無線機のロックを解除してください")
            GoTo Err2
        ElseIf strRx <> "OK" Then
            GoTo Err1
        End If

        ' The identity fields are fetched only when their boxes are visible, as set by
        ' SetSybenexControl.
        If txtCSM.Visible = True Then
            strRx = sio.SioSendData("AL~CSM", 100)
            If String.IsNullOrEmpty(strRx) Then
                GoTo ERR1
            Else
                txtCSM.Text = strRx
            End If
        End If
        If txtSER.Visible = True Then
            strRx = sio.SioSendData("AL~SER", 100)
            If String.IsNullOrEmpty(strRx) Then
                GoTo ERR1
            Else
                txtSER.Text = strRx
            End If
        End If

        If txtVer.Visible = True Then
            strRx = sio.SioSendData("AL~VER", 100)
            If String.IsNullOrEmpty(strRx) Then
                GoTo ERR1
            Else
                txtVer.Text = strRx
            End If
        End If
        ' Each step adds 2 then removes 1, a net gain of one; the +2 must never pass Maximum,
        ' which the counts here respect.
        pbar.Value = 0
        pbar.Maximum = 9
        pbar.Visible = True
        pbar.Value += 2
        pbar.Value -= 1

        ' 512 characters (256 bytes); the first 384 are split into the three 64-byte working
        ' blocks.
        strRx = sio.SioSendData("AL~F0000M", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 512 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1

        strSysAll = strRx
        strSys = Mid(strSysAll, 1, 128)
        strSys1 = Mid(strSysAll, 129, 128)
        strSys2 = Mid(strSysAll, 257, 128)

        ' ExpandSettings waits until this block arrives, because it reads UC and SCR_CODE from
        ' strSys22 as well as the bytes in strSysAll.
        strRx = sio.SioSendData("AL~F0180R", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 128 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        strSys22 = strRx
        ExpandSettings()

        strRx = sio.SioSendData("AL~F0203R", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 128 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        ' Only the first byte of the 64-byte reply is the flag; the same holds for the next two
        ' reads.
        strDisEntEzSet = Mid(strRx, 1, 2)
        ExpandDisEntEzSet()

        strRx = sio.SioSendData("AL~F0204R", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 128 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        strDisEntSet = Mid(strRx, 1, 2)
        ExpandDisEntSet()

        strRx = sio.SioSendData("AL~F0205R", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 128 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        strDisReset = Mid(strRx, 1, 2)
        ExpandDisReset()

        strRx = sio.SioSendData("AL~F0100M", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 512 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        ' Only the first 256 characters (128 bytes) of the 512-character reply form the hide map.
        strHideSetmode = Mid(strRx, 1, 256)
        ExpandHideSetmode()

        ' 2048 characters hold 64 records of 32 characters; only records 0..50 are taken, by
        ' cutting 32 characters off the front each pass.
        strRx = sio.SioSendData("AL~F1300L", 2000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 2048 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1

        For i = 0 To 50
            strPreset(i) = Mid(strRx, 1, 32)
            strRx = Mid(strRx, 33)
        Next
        For i = 1 To 50
            ExpandCh(i)
        Next

        ' This relies on ExpandSettings having already set PRESET_MODE from the block just read;
        ' in channel mode the preset record is kept but not shown.
        If cmbSettings(GetOrder(item_name.PRESET_MODE)).SelectedIndex = 1 Then
            ExpandCh(0)
        End If

        ' Eight net steps against a Maximum of 9 leave Value at 8, so lowering Maximum to 8 shows
        ' a full bar.
        If pbar.Value = pbar.Maximum - 1 Then
            pbar.Maximum -= 1
        End If

        TITLE_FILE_NAME = ""
        Me.Text = Me.GetType().Assembly.GetName().Name + " " + txtDistributor.Text + TITLE_FILE_NAME

        GoTo Final

' Err1 reports and falls through; Err2 and Final share the cleanup that closes the port, hides the
' bar and re-enables the controls.
Err1:
        MsgBox("ERROR")
Err2:
Final:
        sio.SioClose()
        pbar.Visible = False
        SetControl(True)
    End Sub

    ''' <summary>
    ''' Same handshake as btRead, then optional CSM and serial overwrite, then writes every block
    ''' built from the controls, and finally sends AL~RESTART; any reply other than "OK" stops at
    ''' Err1 with the blocks already written left on the device.
    ''' </summary>
    Private Sub btWrite_Click(sender As Object, e As EventArgs) Handles btWrite.Click, WriteALLDataToolStripMenuItem.Click
        Dim DialogResult As System.Windows.Forms.DialogResult
        Dim i As Integer


        SetControl(False)
        sio.BAUD_RATE = BR_NML
        For i = 0 To 9
            strRx = sio.SioSendData("AL~LCDX ", 100)
            If String.IsNullOrEmpty(strRx) Then
                'nop
            ElseIf strRx = "OK" Then
                Exit For
            End If
        Next
        If i = 10 Then
            GoTo Err1
        End If

        strRx = sio.SioSendData("AL~DJ-DPX1 ", 100)
        If String.IsNullOrEmpty(strRx) Then
            GoTo Err1
        ElseIf strRx = "Locked" Then
            MsgBox("無線機のロックを解除してください")
            GoTo Err2
        ElseIf strRx <> "OK" Then
            GoTo Err1
        End If

        ' An empty box or a matching value writes nothing; otherwise the user is asked with No as
        ' default, and answering No continues without writing.
        If txtCSM.Visible = True Then
            If txtCSM.Text <> "" Then
                strRx = sio.SioSendData("AL~CSM", 100)
                If String.IsNullOrEmpty(strRx) Then
                    GoTo Err1
                End If
                If txtCSM.Text <> strRx Then
                    DialogResult = MessageBox.Show("[" + strRx + "]が書かれていますがCSMを上書きしますか？", "上書き確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If DialogResult = System.Windows.Forms.DialogResult.Yes Then
                        strRx = sio.SioSendData("AL~CSM" + txtCSM.Text, 1000)
                        If strRx <> "OK" Then
                            GoTo Err1
                        End If
                    End If
                End If
            End If
        End If

        If txtSER.Visible = True Then
            If txtSER.Text <> "" Then
                strRx = sio.SioSendData("AL~SER", 100)
                If String.IsNullOrEmpty(strRx) Then
                    GoTo Err1
                End If
                If txtSER.Text <> strRx Then
                    DialogResult = MessageBox.Show("[" + strRx + "]が書かれていますがシリアルナンバーを上書きしますか？", "上書き確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If DialogResult = System.Windows.Forms.DialogResult.Yes Then
                        strRx = sio.SioSendData("AL~SER" + txtSER.Text, 1000)
                        If strRx <> "OK" Then
                            GoTo Err1
                        End If
                    End If
                End If
            End If
        End If

        Me.Text = Me.GetType().Assembly.GetName().Name + " " + txtDistributor.Text + TITLE_FILE_NAME

        ' One initial step, two reads, four settings blocks, three flags, two hide halves and 51
        ' records make 63 net steps against a Maximum of 64.
        pbar.Value = 0
        pbar.Maximum = 64
        pbar.Visible = True
        pbar.Value += 2

        pbar.Value -= 1
        ' Reading the settings blocks first means bytes no control maps keep their device values
        ' when the blocks are written back.
        strRx = sio.SioSendData("AL~F0000M", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 512 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1

        strSysAll = strRx
        strSys = Mid(strSysAll, 1, 128)
        strSys1 = Mid(strSysAll, 129, 128)
        strSys2 = Mid(strSysAll, 257, 128)

        strRx = sio.SioSendData("AL~F0180R", 1000)
        If Not String.IsNullOrEmpty(strRx) AndAlso strRx.Length = 128 Then
        Else
            GoTo Err1
        End If
        pbar.Value += 2
        pbar.Value -= 1
        strSys22 = strRx

        ' MakeSettings overlays the controls onto the blocks just read; the flag and hide strings
        ' are rebuilt from the controls alone.
        MakeSettings()
        MakeSettingsDisReset()
        MakeSettingsDisEntEzSet()
        MakeSettingsDisEntSet()
        MakeHideSetmode()

        ' Addresses step by &H40, so each write carries one 128-character (64-byte) block.
        If sio.SioSendData("AL~F0000W" + strSys, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0040W" + strSys1, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0080W" + strSys2, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0180W" + strSys22, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1

        If sio.SioSendData("AL~F0203W" + strDisEntEzSet, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0204W" + strDisEntSet, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0205W" + strDisReset, 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        ' The 128-byte hide map goes out as two 64-byte halves, at &H100 and &H140.
        If sio.SioSendData("AL~F0100W" + Mid(strHideSetmode, 1, 128), 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1
        If sio.SioSendData("AL~F0140W" + Mid(strHideSetmode, 129, 128), 500) <> "OK" Then GoTo Err1
        pbar.Value += 2
        pbar.Value -= 1

        ' Writes all 51 records including record 0, which MakeCh builds from the combos whatever
        ' the preset mode.
        For i = 0 To 50
            If sio.SioSendData("AL~F" + MakeChAdr(&H1300, i) + "W" + MakeCh(i), 500) <> "OK" Then GoTo Err1
            pbar.Value += 2
            pbar.Value -= 1
        Next

        If pbar.Value = pbar.Maximum - 1 Then
            pbar.Maximum -= 1
        End If
        pbar.Visible = False

        If sio.SioSendData("AL~RESTART", 3000) <> "OK" Then GoTo Err1
        GoTo Final

Err1:
        MsgBox("ERROR")
Err2:
Final:
        sio.SioClose()
        pbar.Visible = False
        SetControl(True)
    End Sub

    ''' <summary>
    ''' Sets UC and SCR_CODE from strSys22, then each row from strSysAll. UC is the little-endian
    ''' word at bytes 4-5: if byte 4 is 34 and byte 5 is 01, the text "0134" gives 308.
    ''' </summary>
    Private Sub ExpandSettings()
        strMinAll = strMinAllX1
        Dim tmp_val As Integer

        tmp_val = CInt("&H" & Mid(strSys22, &H4 * 2 + 1 + 2, 2) & Mid(strSys22, &H4 * 2 + 1, 2))
        ' Values past the list end fall back to index 0 (off) instead of selecting a missing item.
        If tmp_val > 511 Then tmp_val = 0
        cmbSettings(GetOrder(item_name.UC)).SelectedIndex = tmp_val
        tmp_val = CInt("&H" & Mid(strSys22, &H6 * 2 + 1 + 2, 2) & Mid(strSys22, &H6 * 2 + 1, 2))
        If tmp_val > 32767 Then tmp_val = 0
        cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndex = tmp_val

        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1
            ExpandSettingsSub(arSettingsLabel(order, 0))
        Next
    End Sub

    ''' <summary>
    ''' Only the exact text "01" selects index 1; any other content, including file text of another
    ''' length, shows index 0.
    ''' </summary>
    Private Sub ExpandDisReset()
        If strDisReset = "01" Then
            cmbSettings(GetOrder(item_name.DIS_RESET)).SelectedIndex = 1
        Else
            cmbSettings(GetOrder(item_name.DIS_RESET)).SelectedIndex = 0
        End If
    End Sub

    Private Sub ExpandDisEntEzSet()

        If strDisEntEzSet = "01" Then
            cmbSettings(GetOrder(item_name.DIS_ENTSET1)).SelectedIndex = 1
        Else
            cmbSettings(GetOrder(item_name.DIS_ENTSET1)).SelectedIndex = 0
        End If
    End Sub

    Private Sub ExpandDisEntSet()
        If strDisEntSet = "01" Then
            cmbSettings(GetOrder(item_name.DIS_ENTSET2)).SelectedIndex = 1
        Else
            cmbSettings(GetOrder(item_name.DIS_ENTSET2)).SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Checks a box unless its byte holds "A5"; HS_TX_POWER (24), for example, is read from
    ''' characters 49-50. HS_NON rows are skipped.
    ''' </summary>
    Private Sub ExpandHideSetmode()

        Dim hide_array_pos As Integer

        For order = 0 To arSettingsLabel.GetLength(0) - 1
            hide_array_pos = arSettingsLabel(order, 3)

            If hide_array_pos <> hidesettings.HS_NON Then
                If Mid(strHideSetmode, hide_array_pos * 2 + 1, 2) = "A5" Then
                    chkSettings(GetOrder(arSettingsLabel(order, 0))).Checked = False
                Else
                    chkSettings(GetOrder(arSettingsLabel(order, 0))).Checked = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts one stored byte into a combo index by subtracting the minimum byte at the same
    ''' offset, both read as two hex characters at 2 × offset + 1.
    ''' </summary>
    Private Sub ExpandSettingsSub(ByVal item_name_x As Integer)
        Dim minval As Integer
        Dim Stored_val As Integer

        Dim Order As Integer = GetOrder(item_name_x)

        Dim sysallptr As Integer = arSettingsLabel(Order, 2)
        ' Covers both 999 (UC, SCR_CODE, flags) and 9999 rows, which are set elsewhere or not at
        ' all.
        If sysallptr >= 999 Then
            Exit Sub
        End If


        Stored_val = CInt("&H" & Mid(strSysAll, sysallptr * 2 + 1, 2))
        minval = CInt("&H" & Mid(strMinAll, sysallptr * 2 + 1, 2))

        Dim cmbmaxcnt As Integer
        cmbmaxcnt = cmbSettings(Order).Items.Count

        ' If the index would pass the list, the byte in strSysAll is first replaced by its
        ' default: with 4 items, stored 07 and minimum 01, index 6 is out of range, so the default
        ' byte is used instead.
        If cmbmaxcnt <= Stored_val - minval Then
            Mid(strSysAll, sysallptr * 2 + 1, 2) = Mid(strSysAllX1, sysallptr * 2 + 1, 2)
            Stored_val = CInt("&H" & Mid(strSysAll, sysallptr * 2 + 1, 2))
        End If
        cmbSettings(Order).SelectedIndex = Stored_val - minval
    End Sub
#Region "設定生成"
    ''' <summary>
    ''' Writes UC and SCR_CODE into strSys22, every mapped row into strSysAll, then re-splits the
    ''' first 384 characters into the three write blocks; characters past 384, present after a
    ''' device read, stay in strSysAll and go to Save but not to btWrite.
    ''' </summary>
    Private Function MakeSettings() As String
        strMinAll = strMinAllX1

        MakeSettingsSub22(GetOrder(item_name.UC), 2)
        MakeSettingsSub22(GetOrder(item_name.SCR_CODE), 3)

        For order As Integer = 0 To arSettingsLabel.GetLength(0) - 1
            MakeSettingsSub(arSettingsLabel(order, 0))
        Next

        strSys = Mid(strSysAll, 1, 128)
        strSys1 = Mid(strSysAll, 129, 128)
        strSys2 = Mid(strSysAll, 257, 128)

        Return strSysAll

    End Function

    ''' <summary>
    ''' Starts from all F so that only boxes cleared now end up as "A5"; a byte cleared earlier but
    ''' now checked returns to FF.
    ''' </summary>
    Private Function MakeHideSetmode() As String
        Dim hide_array_pos As Integer

        strHideSetmode = ""
        Do While Len(strHideSetmode) < 256
            strHideSetmode = strHideSetmode + "F"
        Loop

        For order = 0 To arSettingsLabel.GetLength(0) - 1
            hide_array_pos = arSettingsLabel(order, 3)

            If hide_array_pos <> hidesettings.HS_NON Then
                If chkSettings(GetOrder(arSettingsLabel(order, 0))).Checked = False Then
                    Mid(strHideSetmode, hide_array_pos * 2 + 1, 2) = "A5"
                End If
            End If
        Next

        Return strHideSetmode
    End Function

    ''' <summary>
    ''' Any selection other than index 0 writes "01".
    ''' </summary>
    Private Function MakeSettingsDisReset() As String
        If cmbSettings(GetOrder(item_name.DIS_RESET)).SelectedIndex = 0 Then
            strDisReset = "00"
        Else
            strDisReset = "01"
        End If
        Return strDisReset
    End Function

    Private Function MakeSettingsDisEntEzSet() As String
        If cmbSettings(GetOrder(item_name.DIS_ENTSET1)).SelectedIndex = 0 Then
            strDisEntEzSet = "00"
        Else
            strDisEntEzSet = "01"
        End If
        Return strDisEntEzSet
    End Function

    Private Function MakeSettingsDisEntSet() As String
        If cmbSettings(GetOrder(item_name.DIS_ENTSET2)).SelectedIndex = 0 Then
            strDisEntSet = "00"
        Else
            strDisEntSet = "01"
        End If
        Return strDisEntSet
    End Function

    ''' <summary>
    ''' Inverse of ExpandSettingsSub: index plus minimum, as two hex digits at the row's offset;
    ''' index 2 with minimum 01 stores "03".
    ''' </summary>
    Private Sub MakeSettingsSub(ByVal item_name_x As Integer)
        Dim sysallptr As Integer
        Dim minval As Integer
        Dim Make_val As Integer
        Dim Make_hex As String

        Dim Order As Integer = GetOrder(item_name_x)

        sysallptr = arSettingsLabel(Order, 2)
        If sysallptr >= 999 Then
            Exit Sub
        End If
        minval = CInt("&H" & Mid(strMinAll, sysallptr * 2 + 1, 2))
        Make_val = cmbSettings(Order).SelectedIndex + minval
        Make_hex = Hex(Make_val)
        Do While Len(Make_hex) < 2
            Make_hex = "0" & Make_hex
        Loop
        Mid(strSysAll, sysallptr * 2 + 1, 2) = Make_hex
    End Sub

    ''' <summary>
    ''' eeprom_order counts 2-byte words, so 2 writes bytes 4-5 and 3 writes bytes 6-7, low byte
    ''' first: index 300 is &amp;H12C, padded to "012C" and stored as "2C01".
    ''' </summary>
    Private Sub MakeSettingsSub22(ByVal order As Integer, ByVal eeprom_order As Integer)
        Dim Now_val As Integer
        Dim Make_hex As String

        Now_val = cmbSettings(order).SelectedIndex

        Make_hex = Hex(Now_val)
        Do While Len(Make_hex) < 4
            Make_hex = "0" & Make_hex
        Loop
        Make_hex = Mid(Make_hex, 3, 2) + Mid(Make_hex, 1, 2)
        Mid(strSys22, eeprom_order * 4 + 1, 4) = Make_hex
    End Sub

#End Region

    ''' <summary>
    ''' Record layout (bytes): 0 = A6 marker, 1 = channel (1-35), 4-5 = user code, 6-7 = scramble
    ''' code (both little-endian), 8 = scramble type, 9 = vox. Any failed check shows every field
    ''' at index 0.
    ''' </summary>
    Private Sub ExpandCh(ByVal ch As Integer)   '0:preset
        ' Each check jumps to Err on the first bad field, so one bad field shows index 0 in all
        ' five places.
        Dim marker As Integer
        Dim chIndex As Integer
        Dim ucIndex As Integer
        Dim scrCodeIndex As Integer
        Dim scrTypeIndex As Integer
        Dim voxIndex As Integer

        ' Mid positions are 1-based, so byte n of the record is at characters 2n+1..2n+2.
        marker = CInt("&H" & Mid(strPreset(ch), 1, 2))
        If marker <> &HA6 Then
            GoTo Err
        End If
        chIndex = CInt("&H" & Mid(strPreset(ch), 3, 2))
        If chIndex = 0 OrElse chIndex > 35 Then
            GoTo Err
        End If
        ' High byte from characters 11-12, low byte from 9-10: characters 9-12 reading "2301" give
        ' &H0123 = 291.
        ucIndex = CInt("&H" & Mid(strPreset(ch), 11, 2) & Mid(strPreset(ch), 9, 2))
        If ucIndex > 511 Then
            GoTo Err
        End If
        scrCodeIndex = CInt("&H" & Mid(strPreset(ch), 15, 2) & Mid(strPreset(ch), 13, 2))
        If scrCodeIndex > 32767 Then
            GoTo Err
        End If
        scrTypeIndex = CInt("&H" & Mid(strPreset(ch), 17, 2))
        If scrTypeIndex > 15 Then
            GoTo Err
        End If
        voxIndex = CInt("&H" & Mid(strPreset(ch), 19, 2))
        If voxIndex > 3 Then
            GoTo Err
        End If

        ' The combo list strChNumberDP starts at CH01, hence chIndex - 1; channel 15 gives index
        ' 14, "呼出CH15" in both lists.
        If ch = 0 Then
            cmbSettings(GetOrder(item_name.NOW_CH)).SelectedIndex = chIndex - 1
            cmbSettings(GetOrder(item_name.UC)).SelectedIndex = ucIndex
            cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndex = scrCodeIndex
            cmbSettings(GetOrder(item_name.SCR_TYPE)).SelectedIndex = scrTypeIndex
            cmbSettings(GetOrder(item_name.VOX)).SelectedIndex = voxIndex
        Else
            ' arChAssign keeps "無効" at 0, so the channel byte indexes it directly without the
            ' offset used for the combo.
            dgv(cell.chNumber, ch - 1).Value = arChAssign(chIndex)
            dgv(cell.uc, ch - 1).Value = strUC(ucIndex)
            dgv(cell.scrCode, ch - 1).Value = strScrCode(scrCodeIndex)
            dgv(cell.scrType, ch - 1).Value = strScrType(scrTypeIndex)
            dgv(cell.vox, ch - 1).Value = strVox(voxIndex)

        End If
        Exit Sub

Err:
        If ch = 0 Then
            cmbSettings(GetOrder(item_name.NOW_CH)).SelectedIndex = 0
            cmbSettings(GetOrder(item_name.UC)).SelectedIndex = 0
            cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndex = 0
            cmbSettings(GetOrder(item_name.SCR_TYPE)).SelectedIndex = 0
            cmbSettings(GetOrder(item_name.VOX)).SelectedIndex = 0
        Else
            dgv(cell.chNumber, ch - 1).Value = arChAssign(0)
            dgv(cell.uc, ch - 1).Value = strUC(0)
            dgv(cell.scrCode, ch - 1).Value = strScrCode(0)
            dgv(cell.scrType, ch - 1).Value = strScrType(0)
            dgv(cell.vox, ch - 1).Value = strVox(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the marker and five fields into strPreset(ch) from the combos (ch 0) or the grid row
    ''' (ch 1..50) and returns the whole record; the other bytes keep what the record already held.
    ''' The function's own name serves as scratch text for each hex field.
    ''' </summary>
    Private Function MakeCh(ByVal ch As Integer) As String  '0:preset

        Mid(strPreset(ch), 1, 2) = "A6"
        If ch = 0 Then
            ' Reverses ExpandCh's -1: combo index 4 (CH05) stores "05".
            MakeCh = Hex(cmbSettings(GetOrder(item_name.NOW_CH)).SelectedIndex + 1)
            Do While Len(MakeCh) < 2
                MakeCh = "0" & MakeCh
            Loop
            Mid(strPreset(ch), 3, 2) = MakeCh

            ' Padded to four digits and split, low byte first: index 291 becomes "0123", so
            ' characters 11-12 get "01" and 9-10 get "23".
            MakeCh = Hex(cmbSettings(GetOrder(item_name.UC)).SelectedIndex)
            Do While Len(MakeCh) < 4
                MakeCh = "0" & MakeCh
            Loop
            Mid(strPreset(ch), 11, 2) = Mid(MakeCh, 1, 2)
            Mid(strPreset(ch), 9, 2) = Mid(MakeCh, 3, 2)

            MakeCh = Hex(cmbSettings(GetOrder(item_name.SCR_CODE)).SelectedIndex)
            Do While Len(MakeCh) < 4
                MakeCh = "0" & MakeCh
            Loop
            Mid(strPreset(ch), 15, 2) = Mid(MakeCh, 1, 2)
            Mid(strPreset(ch), 13, 2) = Mid(MakeCh, 3, 2)

            MakeCh = Hex(cmbSettings(GetOrder(item_name.SCR_TYPE)).SelectedIndex)
            Do While Len(MakeCh) < 2
                MakeCh = "0" & MakeCh
            Loop
            Mid(strPreset(ch), 17, 2) = MakeCh

            MakeCh = Hex(cmbSettings(GetOrder(item_name.VOX)).SelectedIndex)
            Do While Len(MakeCh) < 2
                MakeCh = "0" & MakeCh
            Loop
            Mid(strPreset(ch), 19, 2) = MakeCh

        Else
            ' Each field is found by searching for the cell's text in its list; if nothing
            ' matches, that field of the record is left unchanged.
            For t As Integer = 0 To arChAssign.Length - 1
                If dgv(cell.chNumber, ch - 1).Value = arChAssign(t) Then
                    MakeCh = Hex(t)
                    Do While Len(MakeCh) < 2
                        MakeCh = "0" & MakeCh
                    Loop
                    Mid(strPreset(ch), 3, 2) = MakeCh
                    Exit For
                End If
            Next
            For t As Integer = 0 To strUC.Length - 1
                If dgv(cell.uc, ch - 1).Value = strUC(t) Then
                    MakeCh = Hex(t)
                    Do While Len(MakeCh) < 4
                        MakeCh = "0" & MakeCh
                    Loop
                    Mid(strPreset(ch), 11, 2) = Mid(MakeCh, 1, 2)
                    Mid(strPreset(ch), 9, 2) = Mid(MakeCh, 3, 2)
                    Exit For
                End If
            Next

            ' Up to 32768 string comparisons per row for this column alone.
            For t As Integer = 0 To strScrCode.Length - 1
                If dgv(cell.scrCode, ch - 1).Value = strScrCode(t) Then
                    MakeCh = Hex(t)
                    Do While Len(MakeCh) < 4
                        MakeCh = "0" & MakeCh
                    Loop
                    Mid(strPreset(ch), 15, 2) = Mid(MakeCh, 1, 2)
                    Mid(strPreset(ch), 13, 2) = Mid(MakeCh, 3, 2)
                    Exit For
                End If
            Next

            For t As Integer = 0 To strScrType.Length - 1
                If dgv(cell.scrType, ch - 1).Value = strScrType(t) Then
                    MakeCh = Hex(t)
                    Do While Len(MakeCh) < 2
                        MakeCh = "0" & MakeCh
                    Loop
                    Mid(strPreset(ch), 17, 2) = MakeCh
                    Exit For
                End If
            Next

            For t As Integer = 0 To strVox.Length - 1
                If dgv(cell.vox, ch - 1).Value = strVox(t) Then
                    MakeCh = Hex(t)
                    Do While Len(MakeCh) < 2
                        MakeCh = "0" & MakeCh
                    Loop
                    Mid(strPreset(ch), 19, 2) = MakeCh
                    Exit For
                End If
            Next
        End If
        Return strPreset(ch)
    End Function

#Region "文字列保存読み込み"

    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is cancelled; with CheckFileExists off, a
    ''' name that does not yet exist is also returned.
    ''' </summary>
    Private Function SelectOpenFile(ByVal filter As String) As String

        Dim ofd As New OpenFileDialog()
        Dim value As String = ""
        '[ファイルの種類]に表示される選択肢を指定する
        '例：[JEC files (*.jec)|*.jec|すべてのファイル(*.*)|*.*]とする
        If Not String.IsNullOrEmpty(filter) Then
            ofd.Filter = filter
        End If
        '[ファイルの種類]ではじめに選択される文字列の「インデックス」を指定する
        '[ファイルの種類]の一番目の選択肢を選択する場合、1を指定する
        ofd.FilterIndex = 0
        'ダイアログボックスを閉じる前に現在のディレクトリを復元するため、
        'True（デフォルト）が指定しておく
        ofd.RestoreDirectory = True
        ofd.CheckFileExists = False
        '指定されたファイルパスが存在しないとき警告を表示する
        'デフォルトでTrueであるため、必要ない
        ofd.CheckPathExists = True

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            value = ofd.FileName
        End If
        Return value
    End Function

    ''' <summary>
    ''' With the identity fields visible, the suggested name is the receipt number plus the serial
    ''' in parentheses, e.g. "R12" and "345" give "R12(345)".
    ''' </summary>
    Private Function SelectSaveFile(ByVal filter As String) As String

        Dim ofd As New SaveFileDialog()
        Dim value As String = ""

        If txtSER.Visible = True Then
            ofd.FileName = txtReceiptNo.Text
            If txtSER.Text = "" Then
            Else
                ofd.FileName += "(" + txtSER.Text + ")"
            End If
        End If
        If Not String.IsNullOrEmpty(filter) Then
            ofd.Filter = filter
        End If
        ofd.FilterIndex = 0
        'ダイアログボックスを閉じる前に現在のディレクトリを復元するため、
        'True（デフォルト）が指定しておく
        ofd.RestoreDirectory = True
        ofd.CheckFileExists = False
        '指定されたファイルパスが存在しないとき警告を表示する
        'デフォルトでTrueであるため、必要ない
        ofd.CheckPathExists = True

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            value = ofd.FileName
        End If
        Return value
    End Function

    ''' <summary>
    ''' Applies each KEY:value line of a Shift-JIS X1 file as soon as it is read, expanding it
    ''' immediately; unknown keys such as START and END are ignored.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click

        Dim ary() As String
        Dim ch As Integer
        Const enc = "shift_jis"
        Dim sFName As String = SelectOpenFile("X1 files(*.X1)|*.X1")
        If String.IsNullOrEmpty(sFName) Then
            Exit Sub
        End If

        Try
            Dim linedata As String()
            linedata = System.IO.File.ReadAllLines(sFName, System.Text.Encoding.GetEncoding(enc))
            For i As Integer = 0 To linedata.Length - 1
                ' Splits at the first colon only, so values may themselves contain colons.
                ary = Split(linedata(i), ":", 2)
                ' Accepts CH00..CH69; the check below drops 51 and above.
                If Regex.IsMatch(ary(0), "^CH[0123456][0-9]$") Then
                    ch = Val(Regex.Replace(ary(0), "CH", ""))
                    If ch <= 50 Then
                        strPreset(ch) = ary(1)
                        ' Unlike btRead, CH00 is expanded into the combos whatever the preset
                        ' mode.
                        ExpandCh(ch)
                    End If
                ElseIf Regex.IsMatch(ary(0), "^SETTINGS$") Then
                    strSysAll = ary(1)
                    ExpandSettings()
                ElseIf Regex.IsMatch(ary(0), "^SETTINGS22$") Then
                    strSys22 = ary(1)
                    ExpandSettings()
                ElseIf Regex.IsMatch(ary(0), "^DIS_RESET$") Then
                    strDisReset = ary(1)
                    ExpandDisReset()
                ElseIf Regex.IsMatch(ary(0), "^DIS_ENTEZSET$") Then
                    strDisEntEzSet = ary(1)
                    ExpandDisEntEzSet()
                ElseIf Regex.IsMatch(ary(0), "^DIS_ENTSET$") Then
                    strDisEntSet = ary(1)
                    ExpandDisEntSet()
                ElseIf Regex.IsMatch(ary(0), "^HIDE_SETMODE") Then
                    strHideSetmode = ary(1)
                    ExpandHideSetmode()
                ElseIf Regex.IsMatch(ary(0), "^CSM$") Then
                    txtCSM.Text = ary(1)
                ElseIf Regex.IsMatch(ary(0), "^SER$") Then
                    txtSER.Text = ary(1)
                ElseIf Regex.IsMatch(ary(0), "^VER$") Then
                    txtVer.Text = ary(1)
                ElseIf Regex.IsMatch(ary(0), "^RECEIPT_NO$") Then
                    txtReceiptNo.Text = ary(1)
                ElseIf Regex.IsMatch(ary(0), "^DISTRIBUTOR2$") Then
                    txtDistributor2.Text = ary(1)
                End If
            Next
            TITLE_FILE_NAME = " [" + sFName + "]"
            Me.Text = Me.GetType().Assembly.GetName().Name + " " + txtDistributor.Text + TITLE_FILE_NAME

        Catch
            System.Windows.Forms.MessageBox.Show(Err.Description, "ERROR")
        End Try


    End Sub


    ''' <summary>
    ''' WriteAllText creates or overwrites the file with the START line, and every later line is
    ''' appended in a fixed order that Open's handling of SETTINGS22 relies on.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim ch As Integer
        Const enc = "shift_jis"

        Dim sFName As String = SelectSaveFile("X1 files(*.X1)|*.X1")
        If String.IsNullOrEmpty(sFName) Then
            Exit Sub
        End If

        System.IO.File.WriteAllText(sFName, "START:DPX1" + vbCrLf, System.Text.Encoding.GetEncoding(enc))

        ' The Make* calls also refresh the working strings, just as before a device write.
        System.IO.File.AppendAllText(sFName, "SETTINGS:" + MakeSettings() + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        System.IO.File.AppendAllText(sFName, "SETTINGS22:" + strSys22 + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        System.IO.File.AppendAllText(sFName, "DIS_RESET:" + MakeSettingsDisReset() + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        System.IO.File.AppendAllText(sFName, "DIS_ENTEZSET:" + MakeSettingsDisEntEzSet() + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        System.IO.File.AppendAllText(sFName, "DIS_ENTSET:" + MakeSettingsDisEntSet() + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        System.IO.File.AppendAllText(sFName, "HIDE_SETMODE:" + MakeHideSetmode() + vbCrLf, System.Text.Encoding.GetEncoding(enc))

        ' Keys are zero-padded to two digits, CH00 to CH50, matching Open's pattern.
        For ch = 0 To 50
            System.IO.File.AppendAllText(sFName, "CH" + Format(ch, "00") + ":" + MakeCh(ch) + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        Next

        ' Identity lines are saved only when their boxes are visible, mirroring btRead and
        ' btWrite.
        If txtCSM.Visible = True Then
            System.IO.File.AppendAllText(sFName, "CSM:" + txtCSM.Text + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        End If
        If txtSER.Visible = True Then
            System.IO.File.AppendAllText(sFName, "SER:" + txtSER.Text + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        End If
        If txtVer.Visible = True Then
            System.IO.File.AppendAllText(sFName, "VER:" + txtVer.Text + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        End If
        If txtReceiptNo.Visible = True Then
            System.IO.File.AppendAllText(sFName, "RECEIPT_NO:" + txtReceiptNo.Text + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        End If
        If txtDistributor2.Visible = True Then
            System.IO.File.AppendAllText(sFName, "DISTRIBUTOR2:" + txtDistributor2.Text + vbCrLf, System.Text.Encoding.GetEncoding(enc))
        End If

        System.IO.File.AppendAllText(sFName, "END:" + vbCrLf, System.Text.Encoding.GetEncoding(enc))

        TITLE_FILE_NAME = " [" + sFName + "]"
        Me.Text = Me.GetType().Assembly.GetName().Name + " " + txtDistributor.Text + TITLE_FILE_NAME

    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the mode notice on every tab change from the PRESET_MODE combo: index 0 is channel
    ''' mode, shown in red.
    ''' </summary>
    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        TabControl1.Focus()
        If cmbSettings(GetOrder(item_name.PRESET_MODE)).SelectedIndex = 0 Then
            lblPresetOnOff.ForeColor = Color.Red
            lblPresetOnOff.Text = "チャンネルモードが選択されています"
        Else
            lblPresetOnOff.ForeColor = Color.Black
            lblPresetOnOff.Text = "プリセットモードが選択されています"
        End If

    End Sub


    ''' <summary>
    ''' Keeps sio on the port the user picks.
    ''' </summary>
    Private Sub cmbCom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCom.SelectedIndexChanged
        sio.COMM = cmbCom.SelectedItem
    End Sub


    ''' <summary>
    ''' Rebuilds strHideSetmode from the checkboxes; nothing else reads the result here.
    ''' </summary>
    Private Sub bt00_Click(sender As Object, e As EventArgs) Handles bt00.Click

        MakeHideSetmode()

    End Sub

    Private Sub txt1_KeyDown(sender As Object, e As KeyEventArgs) Handles txt1.KeyDown
        If e.KeyCode = Keys.Enter Then
        End If
    End Sub


    Private Sub HelpToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        Model.ShowDialog()
    End Sub


    ''' <summary>
    ''' With chkAllch checked, the value just typed is copied into the same column of all 50 rows;
    ''' columns 0..4 are the five cell positions.
    ''' </summary>
    Private Sub dgv_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles dgv.CellParsing
        If chkAllch.Checked = False Then
            Exit Sub
        End If
        Dim str As String
        str = e.Value

        For j As Integer = 0 To 4
            If dgv.CurrentCell.ColumnIndex = j Then
                For i As Integer = 0 To 49
                    dgv(j, i).Value = str
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opening the drop-down with F4 on entering any of the five combo columns; skipped while
    ''' RefreshControls has the grid hidden.
    ''' </summary>
    Private Sub GridCellEnter1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellEnter

        If dgv.Visible = False Then
            Exit Sub
        End If

        If sender.Columns(e.ColumnIndex).Name = "chNumber" OrElse sender.Columns(e.ColumnIndex).Name = "uc" _
           OrElse sender.Columns(e.ColumnIndex).Name = "scrCode" OrElse sender.Columns(e.ColumnIndex).Name = "scrType" _
           OrElse sender.Columns(e.ColumnIndex).Name = "vox" Then
            SendKeys.Send("{F4}")
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses its editing control, so the handler is removed before being added to avoid
    ''' attaching it twice.
    ''' </summary>
    Private Sub dgv_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) _
        Handles dgv.EditingControlShowing

        Dim cmb As DataGridViewComboBoxEditingControl = TryCast(e.Control, DataGridViewComboBoxEditingControl)
        If cmb Is Nothing Then
            Return
        End If

        RemoveHandler cmb.DropDownClosed, AddressOf Me.dataGridViewComboBox_DropDownClosed
        AddHandler cmb.DropDownClosed, AddressOf Me.dataGridViewComboBox_DropDownClosed

    End Sub

    ''' <summary>
    ''' Commits the chosen item as soon as the list closes, without waiting for the user to leave
    ''' the cell.
    ''' </summary>
    Private Sub dataGridViewComboBox_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmb As DataGridViewComboBoxEditingControl = DirectCast(sender, DataGridViewComboBoxEditingControl)
        cmb.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        cmb.EditingControlDataGridView.EndEdit()
    End Sub

    ''' <summary>
    ''' Toggles every checkbox by the state of the first one: if it is checked, all are cleared,
    ''' otherwise all are checked; hidden checkboxes of HS_NON rows change too, but MakeHideSetmode
    ''' ignores them.
    ''' </summary>
    Private Sub btChkAll_Click(sender As Object, e As EventArgs) Handles btChkAll.Click
        If chkSettings(0).Checked = True Then
            For j As Integer = 0 To arSettingsLabel.GetLength(0) - 1
                chkSettings(j).Checked = False
            Next
        Else
            For j As Integer = 0 To arSettingsLabel.GetLength(0) - 1
                chkSettings(j).Checked = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Linear search on column 0 of arSettingsLabel; when no row matches, the loop ends with j
    ''' equal to the row count (53), which is what is returned.
    ''' </summary>
    Public Function GetOrder(ByVal item_name_x As Integer) As Integer
        Dim j As Integer
        For j = 0 To arSettingsLabel.GetLength(0) - 1
            If item_name_x = arSettingsLabel(j, 0) Then
                Exit For
            End If
        Next
        Return j
    End Function
    Private Sub btCSMclear_Click(sender As Object, e As EventArgs) Handles btCSMclear.Click
        txtCSM.Text = ""
    End Sub

    Private Sub btSERclear_Click(sender As Object, e As EventArgs) Handles btSERclear.Click
        txtSER.Text = ""
    End Sub

    ''' <summary>
    ''' btnFlash is enabled only after cpu accepts the file.
    ''' </summary>
    Private Sub btnOpenMOT_Click(sender As Object, e As EventArgs) Handles btnOpenMOT.Click

        Dim value As String = SelectOpenFile("mot(*.mot)|*.mot|すべてのファイル(*.*)|*.*")

        If value <> "" Then


            If cpu.OpenBinFile(value) = True Then
                btnFlash.Enabled = True
                txtMOT.Text = value
            Else
                btnFlash.Enabled = False
                txtMOT.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the .mot file, checks the port, compares the device's identity reply with the image,
    ''' then hands the transfer to cpu.FlashMacro; any failure ends at ERR, and Final always resets
    ''' the baud rate and closes the port.
    ''' </summary>
    Private Sub btnFlash_Click(sender As Object, e As EventArgs) Handles btnFlash.Click

        Dim i As Integer

        SetControl(False)
        txtFlash.Text = ""
        If cpu.OpenBinFile(txtMOT.Text) = False Then
            btnFlash.Enabled = False
            txtMOT.Text = ""
            GoTo ERR
        End If


        txtFlash.Text = "Uart check"
        ' If "AL" gets no "OK", the port is closed and reopened at BR_NML after 100 ms for one
        ' more try, whose result is not checked.
        If sio.SioSendData("AL", 200) = "OK" Then      'UARTチェック
            'Nop
        Else
            sio.SioClose()
            System.Threading.Thread.Sleep(100)
            sio.BAUD_RATE = BR_NML
            If sio.SioSendData("AL", 200) = "OK" Then
                'Nop
            End If

        End If

        ' The reply's first eight characters must equal the eight image bytes at &HFFF00, or those
        ' bytes must all be &HFF; an empty reply skips the check.
        strRx = sio.SioSendData("AL~WHO", 200)
        If strRx <> "" Then
            For i = 0 To 7
                If cpu(&HFFF00 + i) <> Asc(Mid(strRx, i + 1, 1)) Then
                    Exit For
                End If
            Next
            If i <> 8 Then
                For i = 0 To 7
                    If cpu(&HFFF00 + i) <> &HFF Then
                        Exit For
                    End If
                Next
                If i <> 8 Then
                    MsgBox("MODEL NG")
                    GoTo ERR
                End If
            End If
        End If

        ' The port is closed and reset before cpu's settings are applied and FlashMacro runs with
        ' txtFlash and pbar for progress.
        sio.SioClose()
        System.Threading.Thread.Sleep(100)
        sio.BAUD_RATE = BR_NML
        cpu.ROM_SIZE = 384
        cpu.SKIP_FONT = True
        cpu.INCLUDE_OS = False

        If cpu.FlashMacro(True, txtFlash, pbar) = False Then
            GoTo ERR
        End If

        GoTo Final


ERR:
        MsgBox("ERROR")

Final:
        sio.BAUD_RATE = BR_NML
        sio.SioClose()
        pbar.Visible = False
        SetControl(True)
    End Sub

    ''' <summary>
    ''' Process.Start with an address passes it to the shell, which opens it in the default handler.
    ''' </summary>
    Private Sub UsersManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UsersManualToolStripMenuItem.Click
        System.Diagnostics.Process.Start("https://maker.example/img/manual/manualP20181107001.pdf")
    End Sub

End Class
