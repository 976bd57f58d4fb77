' Renders the linked-address search screen from ADMlinkADR_Search.html by substituting the current
' search values and fixed input lengths into its placeholders. mainProc sends mobile browsers to
' mobileError; otherwise it checks the logged-in user's iCompetence value before filling the
' template. Value_Set reads each search field through the page's default indexer, HTML-encodes it,
' stores it in a matching field, logs it at debug level and registers it for replacement.
' Length_Set registers the hard-coded maximum lengths. Each field name maps to two placeholders,
' %<name>VALUE% and %<name>_LENGTH%.
Imports System.Web

''' <summary>
''' Fifteen fields are handled: eight plain ones and seven with the U_ prefix. Each has its own
''' length field, value field and pair of placeholders, so adding a field means touching all four
''' places.
''' </summary>
Public Class ADMlinkADR_Search
    Inherits MasterSearch_pageBase

    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    '■ 定数定義
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■

    '検索項目の入力最大長設定

    ''' <summary>OFFICECODELength値</summary>
    Protected OFFICECODE_LENGTH As Integer = 50
    ''' <summary>ADDRESSNM1Length値</summary>
    Protected ADDRESSNM1_LENGTH As Integer = 100
    ''' <summary>YUBIN1Length値</summary>
    Protected YUBIN1_LENGTH As Integer = 8
    ''' <summary>ADDRESSA1Length値</summary>
    Protected ADDRESSA1_LENGTH As Integer = 100
    ''' <summary>ADDRESSB1Length値</summary>
    Protected ADDRESSB1_LENGTH As Integer = 100
    ''' <summary>ADDRESSC1Length値</summary>
    Protected ADDRESSC1_LENGTH As Integer = 100
    ''' <summary>TELA1Length値</summary>
    Protected TELA1_LENGTH As Integer = 50
    ''' <summary>TELB1Length値</summary>
    Protected TELB1_LENGTH As Integer = 50
    ''' <summary>U_ADDRESSNM1Length値</summary>
    Protected U_ADDRESSNM1_LENGTH As Integer = 100
    ''' <summary>U_YUBIN1Length値</summary>
    Protected U_YUBIN1_LENGTH As Integer = 8
    ''' <summary>U_ADDRESSA1Length値</summary>
    Protected U_ADDRESSA1_LENGTH As Integer = 100
    ''' <summary>U_ADDRESSB1Length値</summary>
    Protected U_ADDRESSB1_LENGTH As Integer = 100
    ''' <summary>U_ADDRESSC1Length値</summary>
    Protected U_ADDRESSC1_LENGTH As Integer = 100
    ''' <summary>U_TELA1Length値</summary>
    Protected U_TELA1_LENGTH As Integer = 50
    ''' <summary>U_TELB1Length値</summary>
    Protected U_TELB1_LENGTH As Integer = 50


    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    '■ 変数定義
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■

    ''' <summary>OFFICECODE値</summary>
    Protected OFFICECODEVALUE As String = String.Empty
    ''' <summary>ADDRESSNM1値</summary>
    Protected ADDRESSNM1VALUE As String = String.Empty
    ''' <summary>YUBIN1値</summary>
    Protected YUBIN1VALUE As String = String.Empty
    ''' <summary>ADDRESSA1値</summary>
    Protected ADDRESSA1VALUE As String = String.Empty
    ''' <summary>ADDRESSB1値</summary>
    Protected ADDRESSB1VALUE As String = String.Empty
    ''' <summary>ADDRESSC1値</summary>
    Protected ADDRESSC1VALUE As String = String.Empty
    ''' <summary>TELA1値</summary>
    Protected TELA1VALUE As String = String.Empty
    ''' <summary>TELB1値</summary>
    Protected TELB1VALUE As String = String.Empty
    ''' <summary>U_ADDRESSNM1値</summary>
    Protected U_ADDRESSNM1VALUE As String = String.Empty
    ''' <summary>U_YUBIN1値</summary>
    Protected U_YUBIN1VALUE As String = String.Empty
    ''' <summary>U_ADDRESSA1値</summary>
    Protected U_ADDRESSA1VALUE As String = String.Empty
    ''' <summary>U_ADDRESSB1値</summary>
    Protected U_ADDRESSB1VALUE As String = String.Empty
    ''' <summary>U_ADDRESSC1値</summary>
    Protected U_ADDRESSC1VALUE As String = String.Empty
    ''' <summary>U_TELA1値</summary>
    Protected U_TELA1VALUE As String = String.Empty
    ''' <summary>U_TELB1値</summary>
    Protected U_TELB1VALUE As String = String.Empty

    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    '■ メインメソッド
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■

    Public Overrides Sub mainProc()
        'HTMLファイル名設定
        HTMLFileName = "ADMlinkADR_Search.html"

        'ブラウザチェック
        If isMobile() Then
            ' On the mobile path neither Value_Set nor Length_Set runs, so none of the value or
            ' length placeholders are registered.
            mobileError()
        Else
            'アクセス権の確認処理。
            'true:=アクセス権がない場合呼び出し元に戻る(処理終了) 
            'false:=アクセス権がある場合処理続行 
            Dim isNotCompetence As Boolean = False
            ' Integer.Parse throws if the stored competence value is not numeric. isNotCompetence
            ' becomes True for SuperAdmin, Admin, EndUser and KanriUser. It stays False only for
            ' OutSide or for a value matching no case, and those are the only two routes that skip
            ' notCompetenceError.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCteTbl.ADMUserMst.Competence.SuperAdmin
                    isNotCompetence = True
                Case clsCteTbl.ADMUserMst.Competence.Admin
                    isNotCompetence = True
                ' OutSide has no statement, so it leaves isNotCompetence False. A Visual Basic
                ' Case never falls through into the next Case, so OutSide does not pick up the
                ' EndUser assignment below it.
                Case clsCteTbl.ADMUserMst.Competence.OutSide
                Case clsCteTbl.ADMUserMst.Competence.EndUser
                    isNotCompetence = True
                Case clsCteTbl.ADMUserMst.Competence.KanriUser
                    isNotCompetence = True
            End Select
            ' Whether Value_Set and Length_Set still run after notCompetenceError depends on that
            ' method; this code calls them next in any case.
            If isNotCompetence = True Then notCompetenceError()

            '置換文字設定
            Value_Set()
            ' Length_Set registers only the %..._LENGTH% placeholders, a set separate from the
            ' value placeholders registered by Value_Set.
            Length_Set()
        End If
    End Sub


    '**************************************************************
    '* 機能      : VALUE設定
    '* 返却値    : None
    '* 備考      : 
    '**************************************************************
    Private Sub Value_Set()

        '***** 入力値設定 ************************************
        'OFFICECODE値設定
        OFFICECODEVALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sOfficeCode))

        ' Encoding first means markup characters reach the template as entities, e.g. "a<b&c"
        ' becomes "a&lt;b&amp;c". The same encoded string is what gets logged below.
        ADDRESSNM1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sAddressNm1))

        'YUBIN1値設定
        YUBIN1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sYubin1))

        'ADDRESSA1値設定
        ADDRESSA1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sAddressA1))

        'ADDRESSB1値設定
        ADDRESSB1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sAddressB1))

        'ADDRESSC1値設定
        ADDRESSC1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sAddressC1))

        'TELA1値設定
        TELA1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sTelA1))

        'TELB1値設定
        TELB1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sTelB1))

        ' The U_ fields follow the same read, encode and store pattern as the plain fields above,
        ' using the sU_ names from tblADMlinkADR.
        U_ADDRESSNM1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_AddressNm1))

        U_YUBIN1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_Yubin1))

        U_ADDRESSA1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_AddressA1))

        U_ADDRESSB1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_AddressB1))

        U_ADDRESSC1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_AddressC1))

        U_TELA1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_TelA1))

        U_TELB1VALUE = HttpUtility.HtmlEncode(Me(tblADMlinkADR.sU_TelB1))


        ' Each debug line pairs a field name with its stored value. A search field left blank, for
        ' example, logs "TELA1VALUE = " with nothing after the equals sign.
        clsLog.Debug("OFFICECODEVALUE = " & OFFICECODEVALUE)
        clsLog.Debug("ADDRESSNM1VALUE = " & ADDRESSNM1VALUE)
        clsLog.Debug("YUBIN1VALUE = " & YUBIN1VALUE)
        clsLog.Debug("ADDRESSA1VALUE = " & ADDRESSA1VALUE)
        clsLog.Debug("ADDRESSB1VALUE = " & ADDRESSB1VALUE)
        clsLog.Debug("ADDRESSC1VALUE = " & ADDRESSC1VALUE)
        clsLog.Debug("TELA1VALUE = " & TELA1VALUE)
        clsLog.Debug("TELB1VALUE = " & TELB1VALUE)
        clsLog.Debug("U_ADDRESSNM1VALUE = " & U_ADDRESSNM1VALUE)
        clsLog.Debug("U_YUBIN1VALUE = " & U_YUBIN1VALUE)
        clsLog.Debug("U_ADDRESSA1VALUE = " & U_ADDRESSA1VALUE)
        clsLog.Debug("U_ADDRESSB1VALUE = " & U_ADDRESSB1VALUE)
        clsLog.Debug("U_ADDRESSC1VALUE = " & U_ADDRESSC1VALUE)
        clsLog.Debug("U_TELA1VALUE = " & U_TELA1VALUE)
        clsLog.Debug("U_TELB1VALUE = " & U_TELB1VALUE)

        'OFFICECODE値設定
        setReplace_Value("%OFFICECODEVALUE%", OFFICECODEVALUE)

        'ADDRESSNM1値設定
        setReplace_Value("%ADDRESSNM1VALUE%", ADDRESSNM1VALUE)

        'YUBIN1値設定
        setReplace_Value("%YUBIN1VALUE%", YUBIN1VALUE)

        'ADDRESSA1値設定
        setReplace_Value("%ADDRESSA1VALUE%", ADDRESSA1VALUE)

        'ADDRESSB1値設定
        setReplace_Value("%ADDRESSB1VALUE%", ADDRESSB1VALUE)

        'ADDRESSC1値設定
        setReplace_Value("%ADDRESSC1VALUE%", ADDRESSC1VALUE)

        'TELA1値設定
        setReplace_Value("%TELA1VALUE%", TELA1VALUE)

        'TELB1値設定
        setReplace_Value("%TELB1VALUE%", TELB1VALUE)

        'U_ADDRESSNM1値設定
        setReplace_Value("%U_ADDRESSNM1VALUE%", U_ADDRESSNM1VALUE)

        'U_YUBIN1値設定
        setReplace_Value("%U_YUBIN1VALUE%", U_YUBIN1VALUE)

        'U_ADDRESSA1値設定
        setReplace_Value("%U_ADDRESSA1VALUE%", U_ADDRESSA1VALUE)

        'U_ADDRESSB1値設定
        setReplace_Value("%U_ADDRESSB1VALUE%", U_ADDRESSB1VALUE)

        'U_ADDRESSC1値設定
        setReplace_Value("%U_ADDRESSC1VALUE%", U_ADDRESSC1VALUE)

        'U_TELA1値設定
        setReplace_Value("%U_TELA1VALUE%", U_TELA1VALUE)

 
        'U_TELB1値設定
        setReplace_Value("%U_TELB1VALUE%", U_TELB1VALUE)

    End Sub

    '**************************************************************
    '* 機能      : Length設定
    '* 返却値    : None
    '* 備考      : 
    '**************************************************************
    Protected Sub Length_Set()

        'OFFICECODE_LENGTH
        setReplace_Value("%OFFICECODE_LENGTH%", OFFICECODE_LENGTH)
        'ADDRESSNM1LENGTH
        setReplace_Value("%ADDRESSNM1_LENGTH%", ADDRESSNM1_LENGTH)

        'YUBIN1_LENGTH
        setReplace_Value("%YUBIN1_LENGTH%", YUBIN1_LENGTH)

        'ADDRESSA1LENGTH
        setReplace_Value("%ADDRESSA1_LENGTH%", ADDRESSA1_LENGTH)

        'ADDRESSB1LENGTH
        setReplace_Value("%ADDRESSB1_LENGTH%", ADDRESSB1_LENGTH)

        'ADDRESSC1LENGTH
        setReplace_Value("%ADDRESSC1_LENGTH%", ADDRESSC1_LENGTH)

        'TELA1LENGTH
        setReplace_Value("%TELA1_LENGTH%", TELA1_LENGTH)

        'TELB1LENGTH
        setReplace_Value("%TELB1_LENGTH%", TELB1_LENGTH)

        ' The U_ lengths mirror their plain counterparts: 100 for the address name and address
        ' lines, 8 for YUBIN and 50 for TEL. OFFICECODE has no U_ twin and uses 50.
        setReplace_Value("%U_ADDRESSNM1_LENGTH%", U_ADDRESSNM1_LENGTH)

        setReplace_Value("%U_YUBIN1_LENGTH%", U_YUBIN1_LENGTH)

        setReplace_Value("%U_ADDRESSA1_LENGTH%", U_ADDRESSA1_LENGTH)

        setReplace_Value("%U_ADDRESSB1_LENGTH%", U_ADDRESSB1_LENGTH)

        setReplace_Value("%U_ADDRESSC1_LENGTH%", U_ADDRESSC1_LENGTH)

        setReplace_Value("%U_TELA1_LENGTH%", U_TELA1_LENGTH)

        ' This is the last of the fifteen length placeholders. Every value registered in Value_Set
        ' has a matching length here, and that pairing should be kept when fields change.
        setReplace_Value("%U_TELB1_LENGTH%", U_TELB1_LENGTH)

    End Sub

End Class
