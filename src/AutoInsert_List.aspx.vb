Imports System.Web
Imports System.Net
''' <summary>
''' List of auto-insertion rules. mainProc checks competence, restores the search criteria, defines
''' the display columns and renders them, and valueConvertTableData formats each cell.
''' </summary>
Public Class AutoInsert_List
    Inherits List_PageBase


    '----------------------------------------------------------------------------
    '　一覧表示用に変換を行う
    '----------------------------------------------------------------------------
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String,
                                        ByVal row As DataRow) As String


        ' Converts one cell for display. Mode numbers become label placeholders, the two name
        ' columns go through a lookup chosen by the AddPattern setting, and every other column is
        ' HTML-encoded as stored.
        Dim sTmp As String = ""
        Dim value As String = ""
        Dim flg As Boolean = False
        '手動で処理するフィールド
        Select Case ColumnName

            Case AutoInsert.lMode
                ' Modes 1, 2 and 3 map to their label placeholders, and any other value shows
                ' blank. These fixed strings need no encoding.
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case 1
                        value = "%AutoInsert_str_Mode1%"
                    Case 2
                        value = "%AutoInsert_str_Mode2%"
                    Case 3
                        value = "%AutoInsert_str_Mode3%"
                    Case Else
                        value = ""
                End Select

            Case AutoInsert.sDBName, AutoInsert.sUpdateDBName
                ' With AddPattern set to "ON", the stored name goes through the pattern-aware
                ' lookup; otherwise it goes through the plain one. Either result is encoded with
                ' WebUtility.
                If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsertAddPattern).Equals("ON") Then
                    value = WebUtility.HtmlEncode(clsCommon.DBNull2String(clsCommon.getGenkoMasterDBItem_AddPatternPartsSentaku(row(ColumnName))))
                Else
                    value = WebUtility.HtmlEncode(clsCommon.DBNull2String(clsCommon.getGenkoMasterDBItem_AddPartsSentaku(row(ColumnName))))
                End If
            Case Else
                flg = True
        End Select

        If flg Then '手動で処理しない場合
            value = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If
        ' Trim applies after every branch, so padded database values are shown without surrounding
        ' spaces.
        value = value.Trim()
        sTmp = value

        Return sTmp

    End Function
    '前の画面への復元処理
    Protected Overrides Sub setBackValue()
        ' Re-emits the search criteria from the request, HTML-encoded, so they can be carried back
        ' to the search screen.
        setReplace_Value("%lMode%", HttpUtility.HtmlEncode(Me.Item(AutoInsert.lMode)))
        setReplace_Value("%sDBName%", HttpUtility.HtmlEncode(Me.Item(AutoInsert.sDBName)))
        setReplace_Value("%sBeforeConvert%", HttpUtility.HtmlEncode(Me.Item(AutoInsert.sBeforeConvert)))
        setReplace_Value("%sUpdateDBName%", HttpUtility.HtmlEncode(Me.Item(AutoInsert.sUpdateDBName)))
        setReplace_Value("%sAfterConvert%", HttpUtility.HtmlEncode(Me.Item(AutoInsert.sAfterConvert)))

    End Sub

    '------------------------------------------------------------------------------------------------------
    ' メイン処理
    '------------------------------------------------------------------------------------------------------
    Public Overrides Sub mainProc()
        HTMLFileName = "AutoInsert_List.html"

        If isMobile() Then : mobileError()
        Else
            '--------------------------------------------------------------
            'ログインOGM権利チェック
            '--------------------------------------------------------------
            Dim bError As Boolean = False
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bError = True
                    Case 2, 5
                        If Not _dc_loginOGM(OGM.iAutoInsertFlg).Equals("1") Then
                            bError = True
                        End If
                    Case 1
                        bError = True
                    Case 4
                        bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try

            If bError Then : notCompetenceError()
            End If

            reURL()

            '前画面の検索情報が残ってくるように設定する
            setBackValue()

            ' Each dcl entry holds four strings in a fixed order: column, header placeholder, list
            ' flag and alignment. Entry order is display order, so moving an AddRange block moves
            ' its column.
            Dim v As New List(Of String)
            Dim dcl As New List(Of List(Of String))

            '表示の際指定した順番に表示
            v.Clear()
            v.AddRange({AutoInsert.sDBName, "%AutoInsert_str_DBName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            ' A new List copy is stored because v is cleared and reused for the next column.
            dcl.Add(New List(Of String)(v))
            v.Clear()
            v.AddRange({AutoInsert.sBeforeConvert, "%AutoInsert_str_BeforeConvert%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            dcl.Add(New List(Of String)(v))
            v.Clear()
            v.AddRange({AutoInsert.lMode, "%AutoInsert_str_Mode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            dcl.Add(New List(Of String)(v))
            v.Clear()
            v.AddRange({AutoInsert.sUpdateDBName, "%AutoInsert_str_UpdateDBName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            dcl.Add(New List(Of String)(v))
            v.Clear()
            v.AddRange({AutoInsert.sAfterConvert, "%AutoInsert_str_AfterConvert%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            dcl.Add(New List(Of String)(v))

            '2列目の項目
            Dim dcHR As New Dictionary(Of String, String)
            ' These second-row items are keyed by column with their label placeholder, and cover
            ' the 2 and 3 variants of the names and conversion strings.
            dcHR.Add(AutoInsert.sDBName2, "%AutoInsert_str_DBName2%")
            dcHR.Add(AutoInsert.sBeforeConvert2, "%AutoInsert_str_BeforeConvert2%")
            dcHR.Add(AutoInsert.sDBName3, "%AutoInsert_str_DBName3%")
            dcHR.Add(AutoInsert.sBeforeConvert3, "%AutoInsert_str_BeforeConvert3%")
            dcHR.Add(AutoInsert.sUpdateDBName2, "%AutoInsert_str_UpdateDBName2%")
            dcHR.Add(AutoInsert.sAfterConvert2, "%AutoInsert_str_AfterConvert2%")
            dcHR.Add(AutoInsert.sUpdateDBName3, "%AutoInsert_str_UpdateDBName3%")
            dcHR.Add(AutoInsert.sAfterConvert3, "%AutoInsert_str_AfterConvert3%")
            Make_ListHTML(AutoInsert.tableName, dcl, dcHR, 1, 0)

        End If

    End Sub
End Class
