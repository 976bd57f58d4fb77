' Registers or updates one product for the logged-in organisation, then rebuilds its PTM rows and
' price rows from the posted form. result_initProc checks the login's competence and the
' organisation's product master flag, then passes the hidden key fields from makeHiddenString to
' set_PageDataProc. register_MainProc builds the product row and inserts or updates it according
' to Edit_Mode. Unless FennevanProduct is "ON", it then calls Register_ProductPTM and
' Register_PriceTable in that order. Both helpers work through dbProductPTM and dbPriceTable,
' which register_MainProc creates with open transactions, so they must not be called before it.
Imports log4net
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports System.Web.HttpUtility

Public Class Product_Register
    Inherits Register_PageBase
#Region "変数宣言"
    ''' <summary>
    ''' Created in register_MainProc with its own transaction; Register_ProductPTM deletes and
    ''' inserts through it, so it must be set before that call.
    ''' </summary>
    Dim dbProductPTM As clsDataTable
    ''' <summary>
    ''' Created the same way in register_MainProc and used by Register_PriceTable for its delete and
    ''' insert.
    ''' </summary>
    Dim dbPriceTable As clsDataTable
#End Region
    Sub New()
    End Sub
    ''' <summary>
    ''' 隠し項目制御
    ''' </summary>
    ''' <returns></returns>
    Protected Function makeHiddenString() As String
        clsLog.Debug("makeHiddenString start")

        clsLog.Debug("keyProductCode = " & Me("keyProductCode"))
        clsLog.Debug("keyName = " & Me("keyName"))
        clsLog.Debug("keyPrintSide = " & Me("keyPrintSide"))

        Dim strResult As String
        Dim strWork As String = String.Empty

        ' Each value is HTML-encoded so a quote or angle bracket stays inside the value attribute;
        ' the key* request values are sent on as sProductCode, sName and lPrintSide.
        strWork = "<input type=""hidden"" name=""sProductCode"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyProductCode")) & """ />" & vbCrLf
        strWork &= "<input type=""hidden"" name=""sName"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyName")) & """ />" & vbCrLf
        strWork &= "<input type=""hidden"" name=""lPrintSide"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyPrintSide")) & """ />" & vbCrLf

        strResult = strWork
        clsLog.Debug("makeHiddenString end")
        Return strResult
    End Function
    Public Overrides Sub result_initProc()

        ' Phone requests leave here, before the competence check and page setup.
        If isMobile() Then
            'スマーフォンから呼ばれた時の処理
            mobileError()
            Exit Sub
        End If

        Dim blnNotCompetence As Boolean = False
        Try
            ' ippan, shonin and dairiShinsei are always refused. kanri and dairiKanri pass
            ' only when the organisation's product master flag is "1".
            Select Case Int32.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    blnNotCompetence = True
                Case clsCommon.iCompetence.shonin
                    blnNotCompetence = True
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If Me.dc_loginOGM(OGM.iProductMasterFlg).Equals("1") = False Then
                        blnNotCompetence = True
                    End If
                Case clsCommon.iCompetence.dairiShinsei
                    blnNotCompetence = True
            End Select
            ' This check runs for every competence value, including ones no Case matches, so the
            ' page is refused whatever the competence unless the flag is "1".
            If Me.dc_loginOGM(OGM.iProductMasterFlg).Equals("1") = False Then
                blnNotCompetence = True
            End If
        Catch ex As Exception
            ' A competence that does not parse as an integer, or a failing lookup, counts as
            ' refused.
            blnNotCompetence = True

        End Try

        If blnNotCompetence Then
            notCompetenceError()
        End If

        ' The hidden fields from makeHiddenString go to set_PageDataProc together with
        ' Product_Search.aspx and the posted backPage value.
        set_PageDataProc("Product_Search.aspx", Me("backPage") _
                         , "%Product_Master_Title%", makeHiddenString())

    End Sub
    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function register_MainProc() As Boolean
        clsLog.Debug("register_MainProc start")
        Dim RegFlg As Boolean = False
        clsLog.Debug("sOrgaID = " & _dc_loginOGM(OGM.sOrgaID))
        clsLog.Debug("sProductCode = " & Me(tblProduct.sProductCode))
        clsLog.Debug("sName = " & Me(tblProduct.sName))
        clsLog.Debug("lPrintSide = " & Me(tblProduct.lPrintSide))
        clsLog.Debug("Edit_Mode = " & Me("Edit_Mode"))
        '-- ｷｰ項目チェック
        Dim KeyList As New Dictionary(Of String, String)
        ' Every key column of every loaded row must be non-null; the first DBNull ends the
        ' function with its default return value False, before any transaction starts. KeyList is
        ' keyed by column name, so it expects one loaded row: a second row would repeat a key and
        ' Add would throw.
        For Each KeyName As String In dbValue.GetTableKey
            For Each row As DataRow In dbValue.TableValue.Rows
                If IsDBNull(row(KeyName)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                    RegFlg = False
                    Exit Function
                End If
                KeyList.Add(KeyName, clsCommon.DBNull2String(row(KeyName)))
            Next
        Next
        '-- 登録処理
        Try
            '-- transaction開始
            '-- PTMテーブル
            dbProductPTM = New clsDataTable(tblProductPTM.tableName, Me.DBConnection)
            ' All three transactions begin before any write, so the Finally block can commit or
            ' roll them back together.
            dbProductPTM.DBBeginTransaction()
            '-- 価格テーブル
            dbPriceTable = New clsDataTable(tblPriceTable.tableName, Me.DBConnection)
            dbPriceTable.DBBeginTransaction()
            '-- 商品テーブル
            dbValue.DBBeginTransaction()
            ' Val reads the leading number and gives 0 for empty or non-numeric input, e.g. "2"
            ' gives 2 and "" gives 0; lPrintSide is stored as that integer's string.
            Dim lPrintSide As Integer = Val(Me(tblProduct.lPrintSide))
            Dim DicCol As New Dictionary(Of String, String)
            ' The organisation ID comes from the login, not from the form.
            DicCol.Add(tblProduct.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            DicCol.Add(tblProduct.sProductCode, Me(tblProduct.sProductCode))
            DicCol.Add(tblProduct.sName, Me(tblProduct.sName))
            DicCol.Add(tblProduct.lPrintSide, CStr(lPrintSide))
            ' When FennevanProduct is "ON", the price, colour and language columns are not set and
            ' keep the new row's defaults.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
                ' カスタム設定を使用しない場合、全てのカラムを登録する
                DicCol.Add(tblProduct.lTanka, Me(tblProduct.lTanka))
                ' lTanka is passed as typed, while the colour and language values go through Val,
                ' so "3x" is stored as 3.
                DicCol.Add(tblProduct.lOColor, CStr(Val(Me(tblProduct.lOColor))))
                DicCol.Add(tblProduct.lUColor, CStr(Val(Me(tblProduct.lUColor))))
                DicCol.Add(tblProduct.lOLanguage, CStr(Val(Me(tblProduct.lOLanguage))))
                DicCol.Add(tblProduct.lULanguage, CStr(Val(Me(tblProduct.lULanguage))))
            End If

            '配送タイプを使用する場合
            If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
                Dim lHaisoType As Integer = Val(Me(tblProduct.lHaisoType))
                DicCol.Add(tblProduct.lHaisoType, CStr(lHaisoType))
            End If

            ' Only columns named in DicCol are set, each converted from its string to the column's
            ' type by CTypeDynamic; other columns keep the new row's default.
            Dim Row As DataRow = dbValue.TableValue.NewRow()

            For Each Col As DataColumn In dbValue.TableValue.Columns
                If DicCol.Keys.Contains(Col.ToString) Then
                    Row(Col) = CTypeDynamic(DicCol(Col.ToString), Col.DataType)
                End If
            Next
            ' Clearing leaves the new row as the table's only row for DBInsert or DBUpdate, while
            ' KeyList still holds the key values read from the rows loaded earlier.
            dbValue.TableValue.Rows.Clear()
            dbValue.TableValue.Rows.Add(Row)

            clsLog.Debug("Edit_Mode = " & Me("Edit_Mode"))
            ' Any Edit_Mode other than "I" or "U" leaves RegFlg False, so the Finally block rolls
            ' back.
            Select Case Me("Edit_Mode")
                Case "I"
                    '新規登録
                    If dbValue.DBSelectCount(dbValue.createWhere(KeyList)) > 0 Then
                        RegFlg = False
                        Me.setMSG("%Product_Msg_Err001%")
                    Else
                        RegFlg = dbValue.DBInsert
                    End If
                Case "U"
                    '変更
                    RegFlg = dbValue.DBUpdate
            End Select
            ' 登録・更新した場合にPTMと価格テーブルの再作成を行う
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
                'PTM作成を行わない
            Else
                ' Each step runs only if the previous one returned True; the first False ends the
                ' chain and leads to rollback.
                If RegFlg Then
                    RegFlg = Register_ProductPTM()
                End If
                If RegFlg Then
                    RegFlg = Register_PriceTable()
                End If
            End If

        Catch ex As Exception

            ' Setting False before rethrowing makes the Finally block roll back before the
            ' exception leaves the method.
            RegFlg = False
            Throw ex
        Finally
            ' When FennevanProduct is not "ON", all three transactions commit when RegFlg is True
            ' and all roll back otherwise.
            If RegFlg = True Then
                dbProductPTM.DBCommit()
                ' With FennevanProduct "ON", only the PTM transaction is committed or rolled back
                ' here.
                If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
                Else
                    dbPriceTable.DBCommit()
                    dbValue.DBCommit()
                End If
            Else
                dbProductPTM.DBRollBack()
                If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
                Else
                    dbPriceTable.DBRollBack()
                    dbValue.DBRollBack()
                End If
            End If
            clsLog.Debug("register_MainProc end")
        End Try
        Return RegFlg
    End Function
    Public Overrides Sub setTableName()
        Me.tableName = tblProduct.tableName
    End Sub
    Public Overrides Sub replaceNewEditPath()
        Me.setReplace_Value("%newProc_URL%", "Product_Edit.aspx")
    End Sub
    Protected Function Register_ProductPTM() As Boolean
        clsLog.Debug("Register_ProductPTM start")
        clsLog.Debug("hdnSelectOmotePTM = " & Me("hdnSelectOmotePTM"))
        clsLog.Debug("hdnSelectUraPTM = " & Me("hdnSelectUraPTM"))
        clsLog.Debug("chkOAll = " & Me("chkOAll"))
        clsLog.Debug("chkUAll = " & Me("chkUAll"))
        '既存データを削除
        Dim DicCol As New Dictionary(Of String, String)
        ' Old PTM rows for this organisation and product are deleted first so the inserts below
        ' replace them; the organisation ID here comes from the form, while the new rows take the
        ' login's.
        DicCol.Add(tblProductPTM.sOrgaID, Me(tblProduct.sOrgaID))
        DicCol.Add(tblProduct.sProductCode, Me(tblProduct.sProductCode))
        Dim DeleteWhere As String
        DeleteWhere = dbProductPTM.createWhere(DicCol)
        dbProductPTM.DBDelete(DeleteWhere)
        Dim aryPTMID As String()
        Dim MAXPTMCount As Long = -1
        Dim lSide As Long = 0
        Dim lPTMIDCount As Long = 0
        Dim PTM As String
        Dim hPTM As String = Me("hdnSelectOmotePTM")
        Dim uPTM As String = Me("hdnSelectUraPTM")
        Dim PTMFlg As String = Me("chkOAll")
        Dim uPTMFlg As String = Me("chkUAll")
        Dim RegFlg As Boolean = False
        ' The loop runs exactly twice: pass 0 uses hdnSelectOmotePTM and chkOAll, pass 1 uses
        ' hdnSelectUraPTM and chkUAll, and the pass number is stored as lPrintSide.
        Do
            aryPTMID = Split(IIf(lPTMIDCount = 0, hPTM, uPTM), "|")
            PTM = IIf(lPTMIDCount = 0, PTMFlg, uPTMFlg)
            ' If UBound fails, MAXPTMCount stays -1 and the For loop below adds nothing for that
            ' side.
            MAXPTMCount = -1
            On Error Resume Next
            MAXPTMCount = UBound(aryPTMID)
            On Error GoTo 0
            ' When the all-box for a side is checked ("on"), that side stores no rows.
            If PTM <> "on" Then
                For lPTMCount As Long = 0 To MAXPTMCount
                    Dim DicColList As New Dictionary(Of String, String)
                    DicColList.Add(tblProduct.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    DicColList.Add(tblProductPTM.sProductCode, Me(tblProduct.sProductCode))
                    DicColList.Add(tblProductPTM.lPrintSide, CStr(lPTMIDCount))
                    ' The IDs are split on "|" and read with Val, and the first one that gives 0
                    ' ends that side. For example, "3|7|0|9" adds rows for 3 and 7 only, and an
                    ' empty list gives one empty string that reads as 0.
                    DicColList.Add(tblProductPTM.lID, Val(aryPTMID(lPTMCount)))
                    If DicColList(tblProductPTM.lID).Equals("0") Then
                        Exit For
                    End If
                    Dim Row As DataRow = dbProductPTM.TableValue.NewRow()
                    For Each Col As DataColumn In dbProductPTM.TableValue.Columns
                        If DicColList.Keys.Contains(Col.ToString) Then
                            Row(Col) = CTypeDynamic(DicColList(Col.ToString), Col.DataType)
                        End If
                    Next
                    dbProductPTM.TableValue.Rows.Add(Row)
                    lSide += 1
                Next
            End If
            lPTMIDCount += 1
            If lPTMIDCount > 1 Then
                Exit Do
            End If
        Loop While True
        ' One DBInsert writes the rows of both sides inside the transaction begun in
        ' register_MainProc.
        RegFlg = dbProductPTM.DBInsert
        clsLog.Debug("Register_ProductPTM end")
        Return RegFlg
    End Function

    Protected Function Register_PriceTable() As Boolean
        clsLog.Debug("Register_PriceTable start")
        Dim WhereCode = String.Empty
        Dim lHakoNumMAX As Long
        Dim dbKGM As New clsDataTable(KGM.tableName, Me.DBConnection)
        Dim RegFlg As Boolean = False
        Dim DicCol As New Dictionary(Of String, String)
        clsLog.Debug("KGMテーブル読み込み start")
        DicCol.Add(KGM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        WhereCode = dbKGM.createWhere(DicCol)
        ' Each KGM row of the login's organisation yields one price row; lHakoNumMAX is their
        ' count.
        dbKGM.DBSelect(WhereCode)
        lHakoNumMAX = dbKGM.TableValue.Rows.Count
        clsLog.Debug("KGMテーブル読み込み件数 = [" & lHakoNumMAX & "]")
        clsLog.Debug("KGMテーブル読み込み end")
        Dim DicCol2 As New Dictionary(Of String, String)
        DicCol2.Add(tblPriceTable.sOrgaID, Me(tblProduct.sOrgaID))
        DicCol2.Add(tblPriceTable.sProductCode, Me(tblProduct.sProductCode))
        ' Existing price rows for this product are deleted so the insert below replaces them.
        dbPriceTable.DBDelete(dbPriceTable.createWhere(DicCol2))
        For lHakoNum As Long = 0 To lHakoNumMAX - 1
            Dim DicColList As New Dictionary(Of String, String)
            ' The form field is named after the KGM row's lHakoNum, e.g. lHakoNum 3 reads
            ' txtPrice3; Val turns a missing or non-numeric price into 0.
            Dim strValue As String = Me("txtPrice" & dbKGM.TableValue.Rows(lHakoNum)(KGM.lHakoNum))
            DicColList.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            DicColList.Add(tblPriceTable.sProductCode, Me(tblProduct.sProductCode))
            DicColList.Add(tblPriceTable.lHakoNum, dbKGM.TableValue.Rows(lHakoNum)(KGM.lHakoNum))
            DicColList.Add(tblPriceTable.lPrice, Val(strValue))
            Dim Row As DataRow = dbPriceTable.TableValue.NewRow()
            For Each Col As DataColumn In dbPriceTable.TableValue.Columns
                If DicColList.Keys.Contains(Col.ToString) Then
                    Row(Col) = CTypeDynamic(DicColList(Col.ToString), Col.DataType)
                End If
            Next
            dbPriceTable.TableValue.Rows.Add(Row)
        Next
        ' Inserts all built rows in the transaction from register_MainProc; the caller commits or
        ' rolls back.
        RegFlg = dbPriceTable.DBInsert

        clsLog.Debug("Register_PriceTable end")
        Return RegFlg
    End Function

End Class
