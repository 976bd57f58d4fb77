Imports BizCardWEB.clsLog

''' <summary>
''' Sends a card preview PDF to the browser. mainProc builds a session key (PrevOmote, or PrevUra
''' when PrintSide is 1, plus the multi-card index if one is given) and looks it up in the session
''' table through get_PreviewSession. It serves that file from work\ if the file exists. When
''' PrevMake is 1 or the file is missing, it loads the MSD row for the requested organization,
''' employee, card, side and lKigawari, and has clsPreview regenerate the preview. It then rebuilds
''' the file name from those fields plus the first five session-ID characters. setHTML is empty, so
''' the response carries only the PDF.
''' </summary>
Public Class ZoomPreview
    Inherits Master_PageBase

    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

    Protected Overrides Sub setHTML()
    End Sub

    Public Overrides Sub mainProc()
        Dim printSide As String = Me("PrintSide")
        Dim preMake As String = Me("PrevMake") 'プレビュー作り直しかどうか
        Dim index As String = Me("index") 'マルチカードのインデックス
        Dim previewSessionKey As String = "PrevOmote"
        If printSide = "1" Then
            previewSessionKey = "PrevUra"
        End If
        If index <> "" Then previewSessionKey += index
        'セッションpreviewパス
        Dim PdfFilePath As String = System.AppDomain.CurrentDomain.BaseDirectory & "work\"
        Dim pdfFileName As String
        If preMake <> "1" Then
            pdfFileName = get_PreviewSession(previewSessionKey)
            If Not System.IO.File.Exists(PdfFilePath & pdfFileName) Then
                '不存在の場合
                preMake = "1"
            Else
                PdfFilePath &= pdfFileName
            End If
        End If
        If preMake = "1" Then
            'プレビュー再生成
            Dim orgaID As String = Me("sOrgaID")
            Dim syainno As String = Me("sSyainNo")
            Dim meishiNo As String = Me("sMeishiNo")
            Dim kigawari As String = Me("lKigawari")

            Dim pre As New clsPreview()
            Dim MsdData As New clsMSDTable("", DBConnection)
            Dim MsdDataSearch As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            Dim msdValue As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            MsdDataSearch.Add("sOrgaID", orgaID)
            MsdDataSearch.Add("sSyainNo", syainno)
            MsdDataSearch.Add("sMeishiNo", meishiNo)
            MsdDataSearch.Add("lPrintSide", IIf(printSide = "1", "1", "0"))
            MsdDataSearch.Add("lKigawari", kigawari)
            MsdData.DBSelect(MsdData.createWhere(MsdDataSearch, , , , ))
            msdValue = MsdData.getRow2dc()
            Dim cardnum As Integer = -1
            If index <> "" Then
                cardnum = index
            End If
            pre.getPreviewPagePath(msdValue, Nothing, dc_loginADM, dc_loginOGM, False, DBConnection, Session.SessionID.ToString(), True, False, , cardnum)
            pdfFileName = msdValue.Item(MSD.sOrgaID) & "_" _
                & msdValue.Item(MSD.sSyainNo) & "_" _
                & msdValue.Item(MSD.sMeishiNo) & "_" _
                & msdValue.Item(MSD.lPrintSide) & "_" _
                & msdValue.Item(MSD.lKigawari) & "_" _
                & Session.SessionID.ToString().Substring(0, 5)
            PdfFilePath &= pdfFileName & ".pdf"
        End If

        Response.ClearContent()

        Response.Buffer = True
        Response.ContentType = "application/pdf"
        Response.WriteFile(PdfFilePath)
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' 指定のキーのセッションを取得
    ''' </summary>
    ''' <param name="sKey"></param>
    Protected Function get_PreviewSession(ByVal sKey As String) As String
        Dim sValue As String = ""
        Dim apiSend As New clsDataTable(tableNameList.tblSession, DBConnection)

        Dim sWhere As String = "sSessionID='" + Session.SessionID.ToString().Replace("'", "''") + "' and sKey='" + sKey.Replace("'", "''") + "'"
        apiSend.DBSelect(sWhere)
        If (apiSend.TableValue.Rows.Count > 0) Then
            sValue = apiSend.TableValue.Rows(0).Item("sValue")
        End If
        Return sValue
    End Function


    ''' <summary>
    ''' 指定のキーのセッションを削除
    ''' </summary>
    ''' <param name="sKey"></param>
    Protected Sub del_PreviewSession(ByVal sKey As String)
        Dim apiSend As New clsDataTable(tableNameList.tblSession, DBConnection)
        Dim sWhere As String = "sSessionID='" + Session.SessionID.ToString().Replace("'", "''") + "' and sKey='" + sKey.Replace("'", "''") + "'"
        apiSend.DBDelete(sWhere)
    End Sub
End Class
