' Sets up the import page for the ADM table. It turns away smartphone access. It then decides from
' the login user's competence value and company flags whether that user may import, and builds the
' page with a link to ADM_Search.aspx and title placeholders. The Import_PageBase overrides supply
' the file check, the initial processing and the table name.
Option Strict Off
Option Explicit On

Public Class ADM_Import
    Inherits Import_PageBase

    Public Sub New()

    End Sub

    Protected Overrides Function checkFile() As Boolean
        ' Every file passes this check unconditionally.
        checkFile = True
    End Function

    ''' <summary>
    ''' ページ読込初期表示時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        'スマートフォンでアクセスしてないか判定
        If isMobile() Then
            'スマートフォンでアクセス時はスマートフォン用エラーページへ
            mobileError()
            'スマートフォンでアクセスしていない
        Else

            ' bError collects the outcome of the permission rules below; any failing rule sets it,
            ' and so does a competence value that Integer.Parse cannot read, through the Catch.
            Dim bError As Boolean = False
            Try
                ' Competence values with no Case, for example 3, leave bError False and are let
                ' through.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence).ToString)
                Case 0 'システム管理者
                    'Force
                    '会社管理者
                Case 1
                    ' A company administrator may import only when ShoninCheck_ADM is "2".
                    If Not _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                        bError = True
                    End If
                    '一般・一般＋
                Case 2, 5
                    If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                        bError = True
                    Else
                        ' With the employee flag on but the import flag not "1", access depends on
                        ' ADM_DairiShinseiSyainMaster being ON and ShoninCheck_ADM being "2".
                        If Not dc_loginOGM(OGM.iSyainImportFlg).Equals("1") Then
                            '会社指定モード：ON 一般権限者の会社の会社マスタフラグ＝参照/非参照フラグ(未使用)の場合 代理申請が許可されていればエラー
                            If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                                If Not _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                                    bError = True
                                End If
                            Else
                                bError = True
                            End If
                        End If
                    End If
                Case 4 '代理申請者
                    bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try
            If bError = True Then
                notCompetenceError()
            End If
            'ユーザーOKならページの中身を作る　一覧参照
            set_PageDataProc("ADM_Search.aspx", "", "%ADM_Master_Title%", "")
            setTitle("%ADM_Import_Title%")
        End If
    End Sub

    ''' <summary>Import:メイン処理 処理用テーブル名をセット</summary>
    Public Overrides Sub setTableName()
        tableName = ADM.tableName
    End Sub

End Class
