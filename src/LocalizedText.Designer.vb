'''<summary>
'''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Partial Public Class LocalizedText
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BizCardWEB.LocalizedText", GetType(LocalizedText).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースに対し、
    '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  コメント「訪問先を登録します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("ADD_Edit_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADD_Edit_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「取込・出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADD_Edit_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「訪問先マスタ登録」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Edit_Title() As String
        Get
            Return ResourceManager.GetString("ADD_Edit_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「訪問先マスタ出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Export_Title() As String
        Get
            Return ResourceManager.GetString("ADD_Export_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「訪問先マスタ取込」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Import_Title() As String
        Get
            Return ResourceManager.GetString("ADD_Import_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「訪問先マスタを取込ます。よろしいでしょうか。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_ImportConfirm() As String
        Get
            Return ResourceManager.GetString("ADD_ImportConfirm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「名刺情報に記載されている訪問先から、登録した訪問先をリンクできます。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_List_Help01() As String
        Get
            Return ResourceManager.GetString("ADD_List_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「ユーザマスタを登録・更新します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADD_List_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「訪問先マスタ一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_List_Title() As String
        Get
            Return ResourceManager.GetString("ADD_List_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「全ユーザマスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Master_Title() As String
        Get
            Return ResourceManager.GetString("ADD_Master_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「[訪問先]が未入力です。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("ADD_Msg_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「そのデータは使われているのでり消せません」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("ADD_Msg_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「「+条件を追加」を押して検索条件を指定して下さい。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_Help01() As String
        Get
            Return ResourceManager.GetString("ADD_Search_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「選択されていない一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_notSelect() As String
        Get
            Return ResourceManager.GetString("ADD_Search_notSelect", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADD_Search_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADD_Search_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「抽出一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("ADD_Search_SubTitle03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「未選択一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("ADD_Search_SubTitle04", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「訪問先マスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_Search_Title() As String
        Get
            Return ResourceManager.GetString("ADD_Search_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address A を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_AddressA1() As String
        Get
            Return ResourceManager.GetString("ADD_str_AddressA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address B を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_AddressB1() As String
        Get
            Return ResourceManager.GetString("ADD_str_AddressB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address C を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_AddressC1() As String
        Get
            Return ResourceManager.GetString("ADD_str_AddressC1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_AddressNm1() As String
        Get
            Return ResourceManager.GetString("ADD_str_AddressNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 表示名 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_DisplayName() As String
        Get
            Return ResourceManager.GetString("ADD_str_DisplayName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Fax を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_Fax1() As String
        Get
            Return ResourceManager.GetString("ADD_str_Fax1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 No. を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_ID() As String
        Get
            Return ResourceManager.GetString("ADD_str_ID", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 会社ID を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_OfficeID() As String
        Get
            Return ResourceManager.GetString("ADD_str_OfficeID", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 会社名 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_OfficeName() As String
        Get
            Return ResourceManager.GetString("ADD_str_OfficeName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 PrintSide を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_PrintSide() As String
        Get
            Return ResourceManager.GetString("ADD_str_PrintSide", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 訪問先 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_printSide0() As String
        Get
            Return ResourceManager.GetString("ADD_str_printSide0", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 依頼主 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_printSide1() As String
        Get
            Return ResourceManager.GetString("ADD_str_printSide1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 No.の先頭文字はOとN以外 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_Sort() As String
        Get
            Return ResourceManager.GetString("ADD_str_Sort", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 TelA を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_TelA1() As String
        Get
            Return ResourceManager.GetString("ADD_str_TelA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 TelB を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_TelB1() As String
        Get
            Return ResourceManager.GetString("ADD_str_TelB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 番号 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_TelFaxD1() As String
        Get
            Return ResourceManager.GetString("ADD_str_TelFaxD1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 区分 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_TelFaxE1() As String
        Get
            Return ResourceManager.GetString("ADD_str_TelFaxE1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Tel内線 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_TelFaxF1() As String
        Get
            Return ResourceManager.GetString("ADD_str_TelFaxF1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 種別 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_Type() As String
        Get
            Return ResourceManager.GetString("ADD_str_Type", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 userOffice を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_userfile() As String
        Get
            Return ResourceManager.GetString("ADD_str_userfile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Zip を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADD_str_Yubin1() As String
        Get
            Return ResourceManager.GetString("ADD_str_Yubin1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一括削除」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Delete_Import_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Delete_Import_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「表示されているユーザを管理者ユーザに登録します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_Help() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「パスワード取得のお願い」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SignUp_Complete() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SignUp_Complete", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「ユーザからの登録依頼を承認し登録します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SignUp_Help() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SignUp_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「新規ユーザ登録申請」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SignUp_title() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SignUp_title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SignUpSubTitle01() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SignUpSubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「取込・出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SignUpSubTitle02() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SignUpSubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「取込・出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「ユーザマスタ登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Edit_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Edit_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「管理ユーザ一覧出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Export_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Export_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「管理ユーザマスタ取込」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Import_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Import_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「登録されている管理ユーザ一覧です。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_List_Help() As String
        Get
            Return ResourceManager.GetString("ADM_List_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「ユーザマスタを登録・更新・削除します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADM_List_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「ユーザマスタ一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_List_Title() As String
        Get
            Return ResourceManager.GetString("ADM_List_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「全ユーザマスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Master_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Master_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「データマスタを更新しました。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("ADM_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「会社コードが一桁足りません。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("ADM_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「【氏】が未入力です。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("ADM_Msg_alert003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「+条件を追加を押して条件を指定して下さい！」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Help() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「検索条件が指定されていません。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「現在SQL入力モードがONです。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「DB登録されている全てのユーザマスタを導入前の状態に差し戻します。
    '''よろしいでしょうか。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Msg_DelImport_Confirm01() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Msg_DelImport_Confirm01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「許可された該当者のみ行ってください」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Msg_DelImport_Confirm02() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Msg_DelImport_Confirm02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「ユーザマスタを取込ます。
    '''本導入はかなり時間がかかります。よろしいでしょうか。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle01_2() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle01_2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle01_3() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle01_3", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle02_2() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle02_2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「抽出一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「未選択一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle04", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「重複一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle05() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle05", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_SubTitle06() As String
        Get
            Return ResourceManager.GetString("ADM_Search_SubTitle06", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「管理ユーザマスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_Search_Title() As String
        Get
            Return ResourceManager.GetString("ADM_Search_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 組織2 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_SignUp_str_OrgaID() As String
        Get
            Return ResourceManager.GetString("ADM_SignUp_str_OrgaID", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address1 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Address1() As String
        Get
            Return ResourceManager.GetString("ADM_str_Address1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address2 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Address2() As String
        Get
            Return ResourceManager.GetString("ADM_str_Address2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 決済権限 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_ApprovalLevel() As String
        Get
            Return ResourceManager.GetString("ADM_str_ApprovalLevel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 決裁権限 : を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_ApprovalLevelWithColon() As String
        Get
            Return ResourceManager.GetString("ADM_str_ApprovalLevelWithColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 備考 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Biko() As String
        Get
            Return ResourceManager.GetString("ADM_str_Biko", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 部署 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Busho() As String
        Get
            Return ResourceManager.GetString("ADM_str_Busho", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 権限 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Competence() As String
        Get
            Return ResourceManager.GetString("ADM_str_Competence", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 システム を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName0() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName0", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 開発者 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName1() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 全社 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName2() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 局 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName3() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName3", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 所 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName4() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName4", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 エリア を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_CompetenceName5() As String
        Get
            Return ResourceManager.GetString("ADM_str_CompetenceName5", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Contact() As String
        Get
            Return ResourceManager.GetString("ADM_str_Contact", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_DialIn() As String
        Get
            Return ResourceManager.GetString("ADM_str_DialIn", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_EMail() As String
        Get
            Return ResourceManager.GetString("ADM_str_EMail", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Fax() As String
        Get
            Return ResourceManager.GetString("ADM_str_Fax", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_FirstName() As String
        Get
            Return ResourceManager.GetString("ADM_str_FirstName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Jigyosho() As String
        Get
            Return ResourceManager.GetString("ADM_str_Jigyosho", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 上長社員No. を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_JyochoSyainNo() As String
        Get
            Return ResourceManager.GetString("ADM_str_JyochoSyainNo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Keitai() As String
        Get
            Return ResourceManager.GetString("ADM_str_Keitai", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_KyotenCode() As String
        Get
            Return ResourceManager.GetString("ADM_str_KyotenCode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_LastLogin() As String
        Get
            Return ResourceManager.GetString("ADM_str_LastLogin", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_LastName() As String
        Get
            Return ResourceManager.GetString("ADM_str_LastName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_LineID() As String
        Get
            Return ResourceManager.GetString("ADM_str_LineID", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_ManagedID() As String
        Get
            Return ResourceManager.GetString("ADM_str_ManagedID", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_ManageID() As String
        Get
            Return ResourceManager.GetString("ADM_str_ManageID", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Name() As String
        Get
            Return ResourceManager.GetString("ADM_str_Name", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NameMei() As String
        Get
            Return ResourceManager.GetString("ADM_str_NameMei", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NameSei() As String
        Get
            Return ResourceManager.GetString("ADM_str_NameSei", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NextLoginChangePassword() As String
        Get
            Return ResourceManager.GetString("ADM_str_NextLoginChangePassword", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NoReceive() As String
        Get
            Return ResourceManager.GetString("ADM_str_NoReceive", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NotLoginOFF() As String
        Get
            Return ResourceManager.GetString("ADM_str_NotLoginOFF", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NotLoginON() As String
        Get
            Return ResourceManager.GetString("ADM_str_NotLoginON", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_NoUpdate() As String
        Get
            Return ResourceManager.GetString("ADM_str_NoUpdate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Password() As String
        Get
            Return ResourceManager.GetString("ADM_str_Password", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_QRCode() As String
        Get
            Return ResourceManager.GetString("ADM_str_QRCode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Receive() As String
        Get
            Return ResourceManager.GetString("ADM_str_Receive", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_RecvMail() As String
        Get
            Return ResourceManager.GetString("ADM_str_RecvMail", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_RecvMail_1() As String
        Get
            Return ResourceManager.GetString("ADM_str_RecvMail_1", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_RecvMail0() As String
        Get
            Return ResourceManager.GetString("ADM_str_RecvMail0", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_RecvMail1() As String
        Get
            Return ResourceManager.GetString("ADM_str_RecvMail1", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Restriction() As String
        Get
            Return ResourceManager.GetString("ADM_str_Restriction", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Soshiki2() As String
        Get
            Return ResourceManager.GetString("ADM_str_Soshiki2", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Soshiki4() As String
        Get
            Return ResourceManager.GetString("ADM_str_Soshiki4", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("ADM_str_SyainNo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Tel() As String
        Get
            Return ResourceManager.GetString("ADM_str_Tel", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Update() As String
        Get
            Return ResourceManager.GetString("ADM_str_Update", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_UraName() As String
        Get
            Return ResourceManager.GetString("ADM_str_UraName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_userfile() As String
        Get
            Return ResourceManager.GetString("ADM_str_userfile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_WindowsID() As String
        Get
            Return ResourceManager.GetString("ADM_str_WindowsID", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ADM_str_Yakushoku() As String
        Get
            Return ResourceManager.GetString("ADM_str_Yakushoku", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 経費用予算コード を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_YosanCode() As String
        Get
            Return ResourceManager.GetString("ADM_str_YosanCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 郵便番号 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADM_str_Yubin() As String
        Get
            Return ResourceManager.GetString("ADM_str_Yubin", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「会社を取込ます。
    '''本導入はかなり時間がかかります。よろしいでしょうか。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMExp_Search_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("ADMExp_Search_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Edit_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「取込・出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Edit_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「会社マスタ登録」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Edit_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Edit_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「会社マスタ出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Export_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Export_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「会社マスタ取込」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Import_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Import_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「ユーザ情報に会社情報をリンクできます。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_List_Help01() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_List_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「ユーザマスタを登録・更新します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_List_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「会社マスタ一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_List_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_List_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「全ユーザマスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Master_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Master_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「+条件を追加を押して条件を指定して下さい！」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_Help() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「現在SQL入力モードがONです。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「会社を取込ます。
    '''本導入はかなり時間がかかります。よろしいでしょうか。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「未選択一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_SubTitle03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_SubTitle05() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_SubTitle05", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「会社マスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_Search_Title() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_Search_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address A を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_AddressA1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_AddressA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address B を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_AddressB1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_AddressB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address C を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_AddressC1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_AddressC1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Address を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_AddressNm1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_AddressNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 会社ID を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_OfficeCode() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_OfficeCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 会社名 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_OfficeID() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_OfficeID", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 TelA を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_TelA1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_TelA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 TelB を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_TelB1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_TelB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_Address A を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_AddressA1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_AddressA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_Address B を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_AddressB1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_AddressB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_Address C を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_AddressC1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_AddressC1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_Address を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_AddressNm1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_AddressNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_TelA を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_TelA1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_TelA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_TelB を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_TelB1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_TelB1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 U_Zip を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_U_Yubin1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_U_Yubin1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 userOffice を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_userfile() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_userfile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Zip を検索します。
    '''</summary>
    Public Shared ReadOnly Property ADMlinkADR_str_Yubin1() As String
        Get
            Return ResourceManager.GetString("ADMlinkADR_str_Yubin1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「依頼一覧を管理する」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_List_Help() As String
        Get
            Return ResourceManager.GetString("ApplyADM_List_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「項目を入力してください」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_List_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("ApplyADM_List_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「削除しますか？」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_List_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("ApplyADM_List_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「アカウント作成申請一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_List_Title() As String
        Get
            Return ResourceManager.GetString("ApplyADM_List_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「アカウント作成申請者の情報はトークンを使用し照会ツールから取り込みます。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_Search_Help() As String
        Get
            Return ResourceManager.GetString("ApplyADM_Search_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「申請ユーザ管理者マスタ検索」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_Search_Title() As String
        Get
            Return ResourceManager.GetString("ApplyADM_Search_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 決裁権限を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_ApprovalLevel() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_ApprovalLevel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 部所を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_Busho() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_Busho", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 権限を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_Competence() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_Competence", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 Eメール を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_EMail() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_EMail", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 氏名 を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_Name() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_Name", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  ローカライズされた文字列 社員No.を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("ApplyADM_str_SyainNo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「検索条件・並び替え順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ApplyADM_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「一覧の並び順」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ApplyADM_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「アカウント作成申請者抽出一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property ApplyADM_SubTitle03() As String
        Get
            Return ResourceManager.GetString("ApplyADM_SubTitle03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「申請時にエリア選択した管理コード」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property areaName() As String
        Get
            Return ResourceManager.GetString("areaName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「加入/登録が確認できません。
    '''・「設定 &gt;お会員情報登録」にて加入/登録している事業所IDを登録してください。
    '''・事業所IDがわからない場合は最寄の都道府県領を確認してください。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Err_Msg01() As String
        Get
            Return ResourceManager.GetString("Autho_Err_Msg01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「現在IPアドレスが無効です。
    '''管理者にご連絡してください。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Err_MsgIP() As String
        Get
            Return ResourceManager.GetString("Autho_Err_MsgIP", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「メールアドレスが間違っています」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「パスワードが間違っています」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「パスワードの変更が必要です」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「Eメールアドレスの登録がされていません」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error004() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「Eメールアドレス又は会社IDが間違っています」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error005() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error005", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「Eメールアドレスの登録がされていません」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error006() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error006", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「Eメールアドレスの重複にて登録が行えません」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Autho_Msg_Error007() As String
        Get
            Return ResourceManager.GetString("Autho_Msg_Error007", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「[No.]が空白の場合設定できます。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「登録・更新」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Edit_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「取込・出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Edit_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「文字列条件」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Edit_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Edit_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「文字列条件出力」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Export_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Export_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「文字列条件取込」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_Import_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Import_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  コメント「「文字列条件」は対象「文字列」とactionを設定します。
    '''一致するデータを自動でId条件を変更します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_List_Msg_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「データマスタを登録・更新します。」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_List_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  タイトル「文字列条件一覧」に類似したローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property AutoInsert_List_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_List_Title", resourceCulture)
        End Get
    End Property
End Class
