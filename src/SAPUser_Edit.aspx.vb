Imports System.Web

''' <summary>
''' SAPユーザーADM登録・編集画面クラス
''' </summary>
''' <remarks></remarks>
Public Class SAPUser_Edit

    Inherits Edit_PageBase

    ''' <summary>
    ''' Column-to-value map for the edited row. It comes from Me per column on a session redisplay,
    ''' or from the database row otherwise.
    ''' </summary>
    Private dc_EditSAPUser As Dictionary(Of String, String)
    Private Const master_HTMLFileName As String = "SAPUser_Edit.html"

    Public Overrides Sub mainProc()
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)
        HTMLFileName = master_HTMLFileName
        set_Value()
    End Sub

    ''' <summary>
    ''' データをコントロールに設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_Value()
        '   コントロールデータセット 
        Dim sOrgaID As String = ""
        Dim sCorporateCode As String = ""
        Dim sSyainNo As String = ""
        Dim sName As String = ""
        Dim nRowNo As String = ""

        clsLog.Debug("START")

        sOrgaID = Me(tblSAPUser.sOrgaID)

        ' A request arriving through the search page's URL returns there. Any other request uses
        ' setBackURL.
        If Request.Url.ToString.Contains(DtsPageCost.SAPUser_Search) Then
            Me.setReplace_Value(DtsPageCost.MV_BACK_URL, DtsPageCost.SAPUser_Search)
        Else
            Me.setBackURL()
        End If

        Dim dbValue As clsDataTable = New clsDataTable(tblSAPUser.tableName, DBConnection)

        ' sessionFlg rebuilds the values from Me for every table column, so re-displayed input
        ' wins over database data. Insert mode leaves all fields blank.
        If sessionFlg Then
            dc_EditSAPUser = New Dictionary(Of String, String)
            For Each strField As String In dbValue.GetColumns()
                dc_EditSAPUser.Add(strField, Me(strField))
            Next
            sCorporateCode = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sCorporateCode))
            sSyainNo = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sSyainNo))
            sName = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sName))
        Else
            If isMode_I Then

            Else
                'DBセット
                Dim dc As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ' The row is selected by sOrgaID and nRowNo. nRowNo is only filled in this branch,
                ' so its placeholder stays empty for insert and session redisplay.
                dc.Add(tblSAPUser.sOrgaID, sOrgaID)
                dc.Add(tblSAPUser.nRowNo, Me(tblSAPUser.nRowNo))

                dbValue.DBSelect(dbValue.createWhere(dc))
                dc_EditSAPUser = dbValue.getRow2dc()
                sCorporateCode = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sCorporateCode))
                sSyainNo = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sSyainNo))
                sName = HttpUtility.HtmlEncode(dc_EditSAPUser(tblSAPUser.sName))
                nRowNo = dc_EditSAPUser(tblSAPUser.nRowNo)
            End If
        End If
        '   管理者情報
        setReplace_Value(MV_ORGAIDVALUE, HttpUtility.HtmlEncode(sOrgaID))
        setReplace_Value(tblSAPUser.nRowNo & MV_VALUE, nRowNo)
        setReplace_Value(tblSAPUser.sCorporateCode & MV_VALUE, sCorporateCode)
        setReplace_Value(tblSAPUser.sSyainNo & MV_VALUE, sSyainNo)
        setReplace_Value(tblSAPUser.sName & MV_VALUE, sName)
        ' Search conditions carried with the MV_SEARCH suffix are echoed back so the search screen
        ' can restore them.
        setReplace_Value(tblSAPUser.sCorporateCode & MV_SEARCH & MV_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sCorporateCode & MV_SEARCH)))
        setReplace_Value(tblSAPUser.sSyainNo & MV_SEARCH & MV_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo & MV_SEARCH)))
        setReplace_Value(tblSAPUser.sName & MV_SEARCH & MV_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sName & MV_SEARCH)))

        setReplace_Value(MV_EDIT_MODE, HttpUtility.HtmlEncode(Me(MV_EDIT_MODE)))

        clsLog.Debug("E N D")
    End Sub


End Class
