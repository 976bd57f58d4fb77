' Saves the edited holiday calendar for one year. register_MainProc gathers every ticked CBmmdd
' box posted by Holiday_Edit into l_tHolidayArr. Then, inside one transaction, it deletes the
' year's existing tblHoliday rows if there are any and inserts one row per ticked date.
' setTableName chooses the table, and result_initProc chooses the result page and its title. The
' transaction is committed only when the insert reports success; otherwise it is rolled back.
Imports BizCardWEB.Common

Public Class Holiday_Register
    Inherits Register_PageBase

    ' 入力パラメータ
    Private l_tHolidayArr() As Date
    Private l_iHolidayCnt As Int32
    ''' <summary>
    '''Resultのサブ
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        HTMLFileName = "Holiday_Result.html"

        ' Titlebar用文字列
        set_PageDataProc("Holiday_SelectYear.aspx", "", "%Holiday_Edit_Title%", "")
    End Sub

#Region "結果に登録"
    ''' <summary>
    ''' 登録メイン処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>データの上書き更新</remarks>
    Protected Overrides Function register_MainProc() As Boolean
        clsLog.Debug("register_MainProc start")

        Dim bRet As Boolean

        Dim bIsNew As Boolean
        Dim iYear As Int32

        '本番稼働チェック（本番サーバーからは使用不可）
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        '事前のカレンダー入力取り込み
        clsLog.Debug("targetYear:" & Me.Item("targetYear"))
        ' Val gives 0 for a non-numeric year. GetCalendarValues fills l_tHolidayArr through its
        ' ByRef parameter and returns how many dates it found.
        iYear = Val(Me.Item("targetYear"))
        l_iHolidayCnt = GetCalendarValues(iYear, l_tHolidayArr)

        clsLog.Debug("ProcMain() カレンダー入力内容取得 休日数=" & l_iHolidayCnt)

        ' The count taken before the transaction decides whether old rows must be deleted. With
        ' zero rows the delete step is skipped.
        If CountHoliday(iYear) > 0 Then
            bIsNew = False
        Else
            bIsNew = True
        End If

        Try
            ' トランザクションを開始
            dbValue.DBBeginTransaction()

            ' 更新の場合、DBから削除
            If Not bIsNew Then
                DelHoliday(iYear)
            End If

            ' テーブルの初期化を行う
            dbValue.TableValue.Rows.Clear()
            ' TableValue has just been cleared, so only the new dates are present when DBInsert
            ' runs. Each date becomes a new row with only dDayOff set. The date goes through CStr,
            ' which uses the current culture's date format, and CTypeDynamic converts it back to
            ' the column's type. All other columns keep the new row's defaults.
            For Each iDay As Date In l_tHolidayArr
                Dim KeyValue As New Dictionary(Of String, String)
                KeyValue.Add("dDayOff", CStr(iDay))
                ' 新規行作成
                Dim dataRow As DataRow = dbValue.TableValue.NewRow()

                For Each column As DataColumn In dbValue.TableValue.Columns
                    If KeyValue.Keys.Contains(column.ToString()) Then
                        dataRow(column) = CTypeDynamic(KeyValue(column.ToString()), column.DataType)
                    End If
                Next
                ' テーブルにレコードを追加
                dbValue.TableValue.Rows.Add(dataRow)
            Next
            ' bRet comes only from DBInsert, and the Finally block uses it to choose between
            ' commit and rollback.
            bRet = dbValue.DBInsert(Nothing)
        Catch ex As Exception
            ' An exception forces bRet to False, so Finally rolls back before the exception
            ' reaches the caller.
            bRet = False
            Throw ex
        Finally
            If bRet Then
                ' コミット
                dbValue.DBCommit()
            Else
                dbValue.DBRollBack()
            End If
            clsLog.Debug("register_MainProc end")
        End Try

        Return bRet
    End Function
#End Region

#Region "setTableName テーブル設定"
    ''' <summary>
    ''' テーブル設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        Me.tableName = "tblHoliday"
    End Sub
#End Region

#Region "GetCalendarValues 休日の入力を取得する"
    ''' <summary>
    ''' 休日の入力を取得する
    ''' </summary>
    ''' <param name="iYear">[in] 年</param>
    ''' <param name="tHolidayArr">[out] 休日設定の配列</param>
    ''' <returns>入力された数</returns>
    ''' <remarks></remarks>
    Private Function GetCalendarValues(iYear As Int32, ByRef tHolidayArr() As Date) As Int32
        clsLog.Debug("GetCalendarValues start")
        GetCalendarValues = Nothing

        Dim iCnt As Int32 = 0
        ' Starts from an empty array, then walks every day of iYear, 365 or 366 steps. Each date's
        ' checkbox name is built the same way Holiday_Edit builds it.
        ReDim tHolidayArr(-1)

        Dim tDay As Date
        ' 1/1から1年分ループ
        tDay = DateSerial(iYear, 1, 1)
        Do While Year(tDay) = iYear
            Dim cbName As String = GetCheckBoxName(Month(tDay), Day(tDay))
            ' Any posted value that Val reads as non-zero counts as ticked. Holiday_Edit posts 1
            ' for a ticked box.
            Dim bIsChecked As Boolean = IIf(Val(Me.Item(cbName)) = 0, False, True)

            If bIsChecked Then
                ' The array grows by one element for each ticked day. The element is written
                ' through l_tHolidayArr. That is the same array as tHolidayArr only because
                ' register_MainProc passes this field by reference.
                ReDim Preserve tHolidayArr(iCnt)
                l_tHolidayArr(iCnt) = tDay
                iCnt += 1
            End If
            tDay = tDay.AddDays(1)
        Loop

        GetCalendarValues = iCnt
        clsLog.Debug("GetCalendarValues end 取得数[" & iCnt & "]")
    End Function
#End Region

#Region "GetCheckBoxName チェックボックス名を取得する"
    ''' <summary>
    ''' チェックボックス名取得
    ''' </summary>
    ''' <param name="iMonth">[in] 月</param>
    ''' <param name="iDay">[in] 日</param>
    ''' <returns>チェックボックス名</returns>
    ''' <remarks></remarks>
    Private Function GetCheckBoxName(iMonth As Int32, iDay As Int32) As String
        Return "CB" & Format(iMonth, "00") & Format(iDay, "00")
    End Function
#End Region

#Region "CountHoliday 指定した年の登録数を取得する"
    ''' <summary>
    ''' 指定した年の登録数を取得する
    ''' </summary>
    ''' <param name="iYear">[in] 年</param>
    ''' <returns>登録数の数</returns>
    ''' <remarks></remarks>
    Private Function CountHoliday(iYear As Int32) As Long
        clsLog.Debug("CountHoliday start")

        ' 日付の年を抽出
        Dim targetYearWhere = " year(dDayOff) = " & iYear & " "
        ' Counts rows whose dDayOff year equals iYear, using the same filter that DelHoliday
        ' deletes by.
        Dim lRet As Long

        '  Select実行し、結果を返す
        lRet = dbValue.DBSelectCount(targetYearWhere, True)

        clsLog.Debug("CountHoliday end")

        Return lRet
    End Function
#End Region

#Region "DelHoliday 指定した年の登録を削除する"
    ''' <summary>
    ''' 指定した年の登録を削除する
    ''' </summary>
    ''' <param name="iYear">[in] 年</param>
    ''' <returns>削除処理の結果</returns>
    ''' <remarks></remarks>
    Private Function DelHoliday(iYear As Int32) As Boolean
        clsLog.Debug("DelHoliday start")

        ' Removes all of the year's rows, ticked or not, because the insert that follows recreates
        ' the full set.
        Dim bRet As Boolean

        ' 日付の年を抽出
        Dim deleteWhere = " year(dDayOff) = " & iYear & " "

        ' DELファンクション実行
        bRet = dbValue.DBDelete(deleteWhere)

        clsLog.Debug("DelHoliday end")

        Return bRet
    End Function
#End Region

#Region "setBackFunction 個別の戻る処理"
    ''' <summary>
    ''' 個別の戻る処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc()"
    End Function
#End Region
End Class
