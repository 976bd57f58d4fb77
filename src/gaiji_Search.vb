Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports BizCardWEB.clsCommon

'------------------------------------------------------------------------------------------------------------------------
'機能：      外字検索
'------------------------------------------------------------------------------------------------------------------------

Public Class gaiji_Search
   Inherits MasterSearch_pageBase

    ''' <summary> メインルーチン </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        'ログインした組織IDが都設定で運用しているとき、処理をストップする     2008/08/19 START
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)
        ' 2008/08/19 END
        Me.HTMLFileName = "Gaiji_Search.html"

        ' reURL runs before the criteria are echoed.
        reURL() 'URL変換

        set_Value()

    End Sub

    ''' <summary>テキストボックスの値変換</summary>
    ''' <remarks></remarks>
    Protected Sub set_Value()
        ' These echo the request's search criteria into the text boxes. Gaiji_List echoes the same
        ' names, so the criteria survive a round trip.
        setReplace_Value("%YOMIVALUE%", Me(tblGaiji.sYomi))
        setReplace_Value("%KAKUFROMVALUE%", Me("txtKakuFrom"))
        setReplace_Value("%KAKUTOVALUE%", Me("txtKakuTo"))
        setReplace_Value("%OYAMOJIVALUE%", Me(tblGaiji.sOyamoji))
        setReplace_Value("%TYPEVALUE%", Me(tblGaiji.lGaijiType))
    End Sub

End Class
