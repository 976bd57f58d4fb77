Imports System.Web

''' <summary>
''' Renders the edit form for an office's address record from an HTML template, refusing mobile
''' access and logins whose competence is rejected. mainProc names the template, checks competence,
''' then fills placeholders in a fixed order: the focus target, the field values, the maxlength
''' values and finally the office-code input. setValue takes values from the posted form when a
''' session exists, blanks in insert mode, or otherwise the stored row selected by organisation ID
''' and office code. It HTML-encodes each value and leaves the encoded office code in
''' OFFICECODEVALUE, which set_OfficeCode later reads to build either an editable input or fixed
''' text with a hidden input.
''' </summary>
Public Class ADMlinkADR_Edit
    Inherits Edit_PageBase

    '''*********************************************************************************
    '''機能： メイン処理
    '''
    '''引数：なし
    '''
    '''戻値：なし
    '''*********************************************************************************
    Public Overrides Sub mainProc()

        Me.HTMLFileName = "ADMlinkADR_Edit.html"

        'モバイルからのアクセスを拒否
        If isMobile() Then
            mobileError()
        Else

            ' Stays False unless the competence check below sets it; True means the login is
            ' refused.
            Dim b_competence As Boolean = False

            'ログインユーザーの権限をオブジェクトにセット
            Try
                ' 0, 1, 4 and 5 are refused, as is a value that fails to parse. 2 passes.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    ' A competence value not listed here, such as 3, matches no case, so the flag
                    ' stays False and the login passes just as 2 does.
                    Case 0
                        b_competence = True

                    Case 1
                        b_competence = True
                    Case 2
                    Case 5
                        b_competence = True
                    Case 4
                        '' 兼任は権限エラー
                        b_competence = True
                End Select

            Catch ex As Exception
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()

            Me.set_FocusOnload()
            Me.setValue()
            Me.Length_Set()
            ' Must follow setValue, because it reads OFFICECODEVALUE, which holds String.Empty
            ' until setValue assigns the encoded office code.
            Me.set_OfficeCode()

        End If
    End Sub

    ''' <summary>
    ''' PageLoadイベントで起動する particularity処理を隔離する場所
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_FocusOnload()
        ' Replaces the onload focus placeholder with the office-code column name constant.
        Me.setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblADMlinkADR.sOfficeCode)
    End Sub


    ''' <summary>
    ''' Fills the template from one of three sources. With a session, the posted values are
    ''' redisplayed. In insert mode, all fields are blank. Otherwise, the stored row is loaded.
    ''' </summary>
    Protected Sub setValue()
        Dim rowValues As New Generic.Dictionary(Of String, String)
        ' Bound to the link-address table on the page's connection; its column list drives the
        ' session branch and its select fills the update branch.
        Dim cls As clsDataTable = New clsDataTable(tblADMlinkADR.tableName, DBConnection)


        ' Tested before the mode, so when a session exists the posted values are shown even in
        ' insert mode.
        If sessionFlg Then
            ''セッションがあったら
            For Each colName As String In cls.GetColumns
                ' Every column is added, so each key read below is present.
                rowValues.Add(colName, Me.Item(colName))
            Next

        Else
            If isMode_I Then
                ''登録画面
                ''レコードの内容を空白にする
                rowValues.Add(tblADMlinkADR.sOfficeCode, "")
                ' Every column read by the encoding lines below must be added here, or the
                ' dictionary lookup there throws KeyNotFoundException.
                rowValues.Add(tblADMlinkADR.sAddressNm1, "")
                rowValues.Add(tblADMlinkADR.sYubin1, "")
                rowValues.Add(tblADMlinkADR.sAddressA1, "")
                rowValues.Add(tblADMlinkADR.sAddressB1, "")
                rowValues.Add(tblADMlinkADR.sAddressC1, "")
                rowValues.Add(tblADMlinkADR.sTelA1, "")
                rowValues.Add(tblADMlinkADR.sTelB1, "")
                rowValues.Add(tblADMlinkADR.sU_AddressNm1, "")
                rowValues.Add(tblADMlinkADR.sU_Yubin1, "")
                rowValues.Add(tblADMlinkADR.sU_AddressA1, "")
                rowValues.Add(tblADMlinkADR.sU_AddressB1, "")
                rowValues.Add(tblADMlinkADR.sU_AddressC1, "")
                rowValues.Add(tblADMlinkADR.sU_TelA1, "")
                rowValues.Add(tblADMlinkADR.sU_TelB1, "")

            Else
                '更新処理
                Dim dicWhere As New Generic.Dictionary(Of String, String)
                ' The row is looked up by the login organisation's ID and the posted office code.
                dicWhere.Add(tblADMlinkADR.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dicWhere.Add(tblADMlinkADR.sOfficeCode, Me.Item(tblADMlinkADR.sOfficeCode))
                ' createWhere turns the two key pairs into a condition, and DBSelect runs it
                ' against the table held by cls.
                cls.DBSelect(cls.createWhere(dicWhere))

                ' Replaces the empty dictionary with the selected row keyed by column name, so the
                ' lookups below read the stored values.
                rowValues = cls.getRow2dc()
            End If
        End If

        ' Stored already HTML-encoded, because set_OfficeCode writes it straight into markup and
        ' attribute values.
        Me.OFFICECODEVALUE = HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sOfficeCode))
        ' Each value is HTML-encoded before substitution; for example an address of A&B<C is
        ' written as A&amp;B&lt;C.
        Me.setReplace_Value("%ADDRESSNM1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sAddressNm1)))
        Me.setReplace_Value("%YUBIN1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sYubin1)))
        Me.setReplace_Value("%ADDRESSA1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sAddressA1)))
        Me.setReplace_Value("%ADDRESSB1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sAddressB1)))
        Me.setReplace_Value("%ADDRESSC1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sAddressC1)))
        Me.setReplace_Value("%TELA1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sTelA1)))
        Me.setReplace_Value("%TELB1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sTelB1)))
        Me.setReplace_Value("%U_ADDRESSNM1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_AddressNm1)))
        Me.setReplace_Value("%U_YUBIN1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_Yubin1)))
        Me.setReplace_Value("%U_ADDRESSA1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_AddressA1)))
        Me.setReplace_Value("%U_ADDRESSB1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_AddressB1)))
        Me.setReplace_Value("%U_ADDRESSC1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_AddressC1)))
        Me.setReplace_Value("%U_TELA1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_TelA1)))
        Me.setReplace_Value("%U_TELB1VALUE%", HttpUtility.HtmlEncode(rowValues(tblADMlinkADR.sU_TelB1)))

        ' Echoes the request's Edit_Mode back into the page as received.
        Me.setReplace_Value("%Edit_Mode%", Me.Item("Edit_Mode"))
        ' The organisation ID here comes from the login admin dictionary, while the update lookup
        ' above used the login organisation dictionary.
        Me.setReplace_Value("%sOrgaID%", Me._dc_loginADM(ADM.sOrgaID))
    End Sub


    ''**********************************************
    ''   テキストボックスの長さを置換
    ''**********************************************
    Protected OFFICECODEVALUE As String = String.Empty

    ''' <summary>
    ''' Written into maxlength attributes. Keep them no larger than the matching column sizes.
    ''' </summary>
    Protected OFFICECODE_LENGTH As Integer = 50
    ''' <summary>
    ''' These values are only written into the template by Length_Set; no length here is checked on
    ''' the server in this class.
    ''' </summary>
    Protected ADDRESSNM1_LENGTH As Integer = 100
    Protected YUBIN1_LENGTH As Integer = 8
    Protected ADDRESSA1_LENGTH As Integer = 100
    Protected ADDRESSB1_LENGTH As Integer = 100
    Protected ADDRESSC1_LENGTH As Integer = 100
    Protected TELA1_LENGTH As Integer = 50
    Protected TELB1_LENGTH As Integer = 50
    Protected U_ADDRESSNM1_LENGTH As Integer = 100
    Protected U_YUBIN1_LENGTH As Integer = 8
    Protected U_ADDRESSA1_LENGTH As Integer = 100
    Protected U_ADDRESSB1_LENGTH As Integer = 100
    Protected U_ADDRESSC1_LENGTH As Integer = 100
    Protected U_TELA1_LENGTH As Integer = 50
    Protected U_TELB1_LENGTH As Integer = 50

    ''' <summary>
    ''' Substitutes each length field into its placeholder; for example %YUBIN1_LENGTH% becomes 8.
    ''' Order does not matter, since each placeholder is distinct.
    ''' </summary>
    Protected Sub Length_Set()

        ' OFFICECODE_LENGTH is also written directly into the input built by set_OfficeCode, so
        ' changing the field affects both places.
        Me.setReplace_Value("%OFFICECODE_LENGTH%", OFFICECODE_LENGTH)
        Me.setReplace_Value("%ADDRESSNM1_LENGTH%", ADDRESSNM1_LENGTH)
        Me.setReplace_Value("%YUBIN1_LENGTH%", YUBIN1_LENGTH)
        Me.setReplace_Value("%ADDRESSA1_LENGTH%", ADDRESSA1_LENGTH)
        Me.setReplace_Value("%ADDRESSB1_LENGTH%", ADDRESSB1_LENGTH)
        Me.setReplace_Value("%ADDRESSC1_LENGTH%", ADDRESSC1_LENGTH)
        Me.setReplace_Value("%TELA1_LENGTH%", TELA1_LENGTH)
        Me.setReplace_Value("%TELB1_LENGTH%", TELB1_LENGTH)
        Me.setReplace_Value("%U_ADDRESSNM1_LENGTH%", U_ADDRESSNM1_LENGTH)
        Me.setReplace_Value("%U_YUBIN1_LENGTH%", U_YUBIN1_LENGTH)
        Me.setReplace_Value("%U_ADDRESSA1_LENGTH%", U_ADDRESSA1_LENGTH)
        Me.setReplace_Value("%U_ADDRESSB1_LENGTH%", U_ADDRESSB1_LENGTH)
        Me.setReplace_Value("%U_ADDRESSC1_LENGTH%", U_ADDRESSC1_LENGTH)
        Me.setReplace_Value("%U_TELA1_LENGTH%", U_TELA1_LENGTH)
        Me.setReplace_Value("%U_TELB1_LENGTH%", U_TELB1_LENGTH)

    End Sub

    ''' <summary>
    ''' In insert mode the office code is editable. Otherwise it is shown as text with a hidden
    ''' input, so the key posts back unchanged and cannot be edited.
    ''' </summary>
    Private Sub set_OfficeCode()

        Dim str_officecode As String = ""
        Dim str_ReadOnly As String = ""

        If (Me.isMode_I) Then
            ' OFFICECODEVALUE is already encoded by setValue, so it is concatenated without
            ' encoding again; encoding twice would show &amp; literally.
            str_officecode = str_officecode & "<input type=""text"" class=""form-control ime_on"" maxlength=""" & OFFICECODE_LENGTH & """ name=""sOfficeCode"" value=""" & Me.OFFICECODEVALUE & """>" & vbCrLf
        Else
            ' The code appears twice, once as visible text and once as the hidden input's value,
            ' so the posted form still carries sOfficeCode.
            str_officecode = str_officecode & Me.OFFICECODEVALUE & "<INPUT TYPE=""hidden"" NAME=""sOfficeCode"" VALUE=""" & Me.OFFICECODEVALUE & """>" & vbCrLf
            str_ReadOnly = " read-only"
        End If

        ' In insert mode both placeholders are still replaced, the class with an empty string, so
        ' no raw placeholder is left in the page.
        Me.setReplace_Value("%READONLY_CLASS%", str_ReadOnly)
        Me.setReplace_Value("%OFFICECODE%", str_officecode)

    End Sub


End Class
