''' <summary>
''' Constants compared with login values.
''' </summary>
Public Class Consts

    ''' <summary>
    ''' Values of ADM.iCompetence as the personnel-change pages check them (the same numbers as
    ''' Kigawari_Launch, Kigawari_Delete and the menu use).
    ''' </summary>
    Public Enum CompetenceCode As Integer
        バックアップ_リストア = 0
        PICアップロード = 1
        PIC編集_デバイス設定 = 2
        全体設定 = 4
        売上情報ダウンロード = 5
    End Enum

End Class
