
'''<summary>
'''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
'''</summary>
Partial Public Class LocalizedText
    
    Public Shared ReadOnly Property DataCheck_Msg_Err014() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err015() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err015", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err016() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err016", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err017() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err017", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err018() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err018", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err019() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err019", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err020() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err020", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err021() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err021", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err022() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err022", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err023() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err023", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err024() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err024", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err025() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err025", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err026() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err026", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err027() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err027", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err028() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err028", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_0() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_1() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_2() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_3() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_4() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_5() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err029_6() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err029_6", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err030() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err030", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err031() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err031", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err032() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err032", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err033() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err033", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err034() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err034", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err035() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err035", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err036() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err036", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err037() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err037", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err038() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err038", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err039() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err039", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err040() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err040", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err041() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err041", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err042() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err042", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err043() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err043", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err044() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err044", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err045() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err045", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err046() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err046", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err047() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err047", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err048() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err048", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err049() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err049", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err050() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err050", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err051() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err051", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err052() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err052", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err053() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err053", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err054() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err054", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err055() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err055", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err056() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err056", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err057() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err057", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err058() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err058", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err059() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err059", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err060() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err060", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err061() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err061", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err062() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err062", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err063() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err063", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err064() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err064", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err065() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err065", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err066() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err066", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err067() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err067", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err068() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err068", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err069() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err069", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err070() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err070", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071_0() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071_1() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071_2() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071_3() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071_3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err071_4() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err071_4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err072() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err072", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err073() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err073", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err074() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err074", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err075() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err075", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err076() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err076", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err077() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err077", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err078() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err078", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err079() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err079", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err080() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err080", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err081() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err081", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err082() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err082", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err083() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err083", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err084() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err084", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err085() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err085", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err086() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err086", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err087() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err087", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err088() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err088", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err089() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err089", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err090() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err090", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err091() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err091", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err092() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err092", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err093() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err093", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err094() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err094", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err095() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err095", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err096() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err096", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err097() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err097", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err098() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err098", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err099() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err099", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err100() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err100", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err101() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err101", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err102() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err102", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err103() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err103", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err104() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err104", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err105() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err105", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err106() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err106", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err107() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err107", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err108() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err108", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err109() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err109", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err110() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err110", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err111() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err111", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err112() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err112", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err113() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err113", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err114() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err114", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err115() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err115", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err116() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err116", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err117() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err117", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err118() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err118", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err119() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err119", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err120() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err120", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err121() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err121", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err122() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err122", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err123() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err123", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err124() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err124", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err125() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err125", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err126() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err126", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err127() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err127", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err128() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err128", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err129() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err129", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err130() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err130", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err131() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err131", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err132() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err132", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err133() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err133", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err134() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err134", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err135() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err135", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err136() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err136", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err137() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err137", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err138() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err138", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err139() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err139", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err140() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err140", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err141() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err141", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err142() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err142", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err143() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err143", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_AddType() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_AddType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_Column() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_Column", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_ColumnLogicalTitle() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_ColumnLogicalTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_ColumnTitle() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_ColumnTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_Competence() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_Competence", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_Header() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_Header", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_RowNum() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_RowNum", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_str_ValueTitle() As String
        Get
            Return ResourceManager.GetString("DataCheck_str_ValueTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delete_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Delete_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delete_PageBase_Msg_Success() As String
        Get
            Return ResourceManager.GetString("Delete_PageBase_Msg_Success", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delete_PageBase_Title() As String
        Get
            Return ResourceManager.GetString("Delete_PageBase_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Info001() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Info001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Info002() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Info002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Info003() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Info003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImport_PageBase_Msg_Info004() As String
        Get
            Return ResourceManager.GetString("DelImport_PageBase_Msg_Info004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log001() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log002() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log003() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log004() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log005() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log006() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log007_1() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log007_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log007_2() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log007_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DelImportLog_msg_log008() As String
        Get
            Return ResourceManager.GetString("DelImportLog_msg_log008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Import_Title() As String
        Get
            Return ResourceManager.GetString("Delivered_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("Delivered_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Delivered_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Delivered_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Search_Title() As String
        Get
            Return ResourceManager.GetString("Delivered_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delivered_Title() As String
        Get
            Return ResourceManager.GetString("Delivered_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_ADMtoMSD() As String
        Get
            Return ResourceManager.GetString("Edit_Button_ADMtoMSD", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_DataRef() As String
        Get
            Return ResourceManager.GetString("Edit_Button_DataRef", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_DataSave() As String
        Get
            Return ResourceManager.GetString("Edit_Button_DataSave", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_Option() As String
        Get
            Return ResourceManager.GetString("Edit_Button_Option", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_Preview() As String
        Get
            Return ResourceManager.GetString("Edit_Button_Preview", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Button_selectGaiji() As String
        Get
            Return ResourceManager.GetString("Edit_Button_selectGaiji", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Help03() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_ListTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_ListTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Msg_001() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Msg_001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainList_Title1() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainList_Title1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainSelect_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainSelect_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainSelect_ListTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainSelect_ListTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainSelect_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainSelect_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainSelect_Title1() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainSelect_Title1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainStart_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainStart_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainStart_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainStart_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainStart_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainStart_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainStart_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainStart_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ChangeSyainStart_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ChangeSyainStart_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_CheckOyamojiExist_ButtonTitle() As String
        Get
            Return ResourceManager.GetString("Edit_CheckOyamojiExist_ButtonTitle", resourceCulture)
        End Get
    End Property
End Class
