Imports TKMP

Public Class SelectPartsPermission_Edit
    Inherits Edit_PageBase

#Region "メイン処理"
    ''' <summary>
    ''' 
    ''' </summary>
    Public Overrides Sub mainProc()
        'HTML設定
        HTMLFileName = "SelectPartsPermission_Edit.html"

        ' Mobile clients are stopped before the permission check.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        'アクセス制限チェック
        Dim HaveCompetence As Boolean = False
        Try
            ' Unlike the payment master pages, this list also allows dairiShinsei. A parse failure
            ' still leaves access denied.
            Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri
                    HaveCompetence = True
                Case Else
            End Select
        Catch ex As Exception

        End Try

        If Not HaveCompetence Then
            notCompetenceError()
        End If

        'パーツID設定
        set_PartsID()

        'フォーカス属性設定
        set_FocusOnload()

        'その他要素の値の設定
        setValue()
    End Sub

    ''' <summary>
    ''' In insert mode the parts ID box can be edited and takes focus. In edit mode it is read-only,
    ''' so focus goes to the kyoten code.
    ''' </summary>
    Protected Sub set_FocusOnload()
        If Me.isMode_I Then
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblSelPrtPermission.sPartsID)
        Else
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblSelPrtPermission.sKyotenCode)
        End If
    End Sub

    ''' <summary>
    ''' その他ページ要素に値をセット
    ''' </summary>
    Protected Sub setValue()
        ' dc gets one value per field, from posted values, blank insert defaults, or the stored
        ' row.
        Dim dc As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim table1 As New clsDataTable(tblSelPrtPermission.tablename, DBConnection)
        ' When sessionFlg is set, every column is refilled from the page values, so submitted
        ' input is redisplayed instead of reloaded.
        If sessionFlg Then
            For Each Column As String In table1.GetColumns
                dc.Add(Column, Me(Column))
            Next
        Else
            ' In insert mode only the organisation comes from the login. Parts ID, kyoten code and
            ' file start blank.
            If Me.isMode_I Then
                dc.Add(tblSelPrtPermission.sOrgaID, _dc_loginOGM(OGM.sOrgaID))

                dc.Add(tblSelPrtPermission.sPartsID, "")

                dc.Add(tblSelPrtPermission.sKyotenCode, "")

                dc.Add(tblSelPrtPermission.sFile, "")

            Else
                ' In edit mode the record is looked up by organisation and parts ID only. Kyoten
                ' code and file are not part of the key.
                Dim where As Dictionary(Of String, String) = New Dictionary(Of String, String)
                where.Add(tblSelPrtPermission.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                where.Add(tblSelPrtPermission.sPartsID, Me(tblSelPrtPermission.sPartsID))
                table1.DBSelect(table1.createWhere(where))
                ' The selected row becomes a dictionary. The three substitutions below index it by
                ' sPartsID, sKyotenCode and sFile.
                dc = table1.getRow2dc()
            End If
        End If

        setReplace_Value("%sOrgaID%", dc_loginADM("sOrgaID"))
        ' Stored values are HTML-encoded before they go into the template.
        setReplace_Value("%PARTSIDVALUE%", System.Web.HttpUtility.HtmlEncode(dc(tblSelPrtPermission.sPartsID)))
        setReplace_Value("%KYOTENCODEVALUE%", System.Web.HttpUtility.HtmlEncode(dc(tblSelPrtPermission.sKyotenCode)))
        setReplace_Value("%FILEVALUE%", System.Web.HttpUtility.HtmlEncode(dc(tblSelPrtPermission.sFile)))
        setReplace_Value("%Edit_Mode%", Me("Edit_Mode"))

    End Sub

    ''' <summary>
    ''' パーツID
    ''' </summary>
    Private Sub set_PartsID()
        ' set_PartsID builds the parts ID field markup that replaces %PARTSID%.
        Dim PartsID_Box As String = ""
        Dim READONLY_Class As String = "" '読み取り専用入力ボックスを表すクラス(ID)

        If isMode_I Then
            ' The insert box allows up to 50 characters, compared with 20 for the payment master
            ' ID.
            PartsID_Box &= "<input type=""text"" class=""ime_off form-control"" " _
                & " MAXLENGTH=""50""" _
                & " SIZE=""50""" _
                & " NAME=""sPartsID""" _
                & " VALUE=""""" _
                & " >" & vbCrLf
        Else
            ' In edit mode the parts ID is shown as text and also sent in a hidden sPartsID input.
            ' Both use the %PARTSIDVALUE% placeholder filled in setValue.
            PartsID_Box &= "%PARTSIDVALUE%" _
                & "<INPUT" _
                & " TYPE=""hidden""" _
                & " NAME=""sPartsID""" _
                & " VALUE=""%PARTSIDVALUE%"">" & vbCrLf

            ' The leading space lets the class be appended to an existing class attribute.
            READONLY_Class = " read-only"
        End If

        setReplace_Value("%READONLY_CLASS%", READONLY_Class)
        setReplace_Value("%PARTSID%", PartsID_Box)
    End Sub
#End Region


End Class
