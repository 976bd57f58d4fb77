Imports TKMP

Public Class PaymentMaster_Edit
    Inherits Edit_PageBase

#Region "メイン処理"
    ''' <summary>
    ''' 
    ''' </summary>
    Public Overrides Sub mainProc()
        'HTML設定
        HTMLFileName = "PaymentMaster_Edit.html"

        ' The HTML file name is set first, and the mobile check runs before the permission check.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        'アクセス制限チェック
        Dim HaveCompetence As Boolean = False
        Try
            ' A parse failure is swallowed and leaves HaveCompetence False. It is treated the same
            ' as an unlisted competence level.
            Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    HaveCompetence = True
                Case Else
            End Select
        Catch ex As Exception

        End Try

        If Not HaveCompetence Then
            notCompetenceError()
        End If

        'フォーカス属性設定
        set_FocusOnload()

        'ID設定
        set_ID()

        'その他要素の値の設定
        setValue()
    End Sub
    ''' <summary>
    ''' In insert mode (isMode_I) the ID box can be edited, so it gets the initial focus. In edit
    ''' mode the ID is read-only, so focus goes to the payment number field instead.
    ''' </summary>
    Protected Sub set_FocusOnload()
        If Me.isMode_I Then
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblPaymentMaster.sID)
        Else
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblPaymentMaster.sPaymentNumber)
        End If
    End Sub

    ''' <summary>
    ''' その他ページ要素に値をセット
    ''' </summary>
    Protected Sub setValue()
        ' row holds one value per field to render. It comes from one of three sources: posted
        ' values, blank insert defaults, or the stored database row.
        Dim row As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim table1 As New clsDataTable(tblPaymentMaster.tablename, DBConnection)
        ' When sessionFlg is set, every table column is refilled from the page's own values
        ' (Me(Column)). The form then shows the submitted input instead of reloading the record
        ' from the database.
        If sessionFlg Then
            For Each Column As String In table1.GetColumns
                row.Add(Column, Me(Column))
            Next
        Else
            ' In insert mode only the organisation is prefilled, taken from the login. ID and
            ' payment number start blank.
            If Me.isMode_I Then
                row.Add(tblPaymentMaster.sOrgaID, _dc_loginOGM(OGM.sOrgaID))

                row.Add(tblPaymentMaster.sID, "")

                row.Add(tblPaymentMaster.sPaymentNumber, "")

            Else
                ' In edit mode the record is selected by organisation, ID and payment number
                ' together, so all three must match.
                Dim where As Dictionary(Of String, String) = New Dictionary(Of String, String)
                where.Add(tblPaymentMaster.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                where.Add(tblPaymentMaster.sID, Me(tblPaymentMaster.sID))
                where.Add(tblPaymentMaster.sPaymentNumber, Me(tblPaymentMaster.sPaymentNumber))
                table1.DBSelect(table1.createWhere(where))
                ' getRow2dc turns the selected row into a dictionary. The substitutions below
                ' index it by sID and sPaymentNumber.
                row = table1.getRow2dc()
            End If
        End If

        setReplace_Value("%sOrgaID%", dc_loginADM("sOrgaID"))
        ' Field values are HTML-encoded before they go into the template. For example, "A&B" is
        ' written as "A&amp;B".
        setReplace_Value("%IDVALUE%", System.Web.HttpUtility.HtmlEncode(row(tblPaymentMaster.sID)))
        setReplace_Value("%PAYMENTNUMBERVALUE%", System.Web.HttpUtility.HtmlEncode(row(tblPaymentMaster.sPaymentNumber)))
        setReplace_Value("%Edit_Mode%", System.Web.HttpUtility.HtmlEncode(Me("Edit_Mode")))

    End Sub

    ''' <summary>
    ''' IDの設定
    ''' </summary>
    Private Sub set_ID()
        ' set_ID builds the markup for the ID field that replaces %ID%; the markup depends on the
        ' mode.
        Dim ID_Box As String = ""
        Dim READONLY_Class As String = "" '読み取り専用入力ボックスを表すクラス(ID)

        If isMode_I Then
            ID_Box &= "<input type=""text"" class=""ime_off form-control"" " _
                & " MAXLENGTH=""20""" _
                & " SIZE=""50""" _
                & " NAME=""sID""" _
                & " VALUE=""""" _
                & " >" & vbCrLf
        Else
            ' In edit mode the ID is shown as text and also sent in a hidden sID input. Both carry
            ' the %IDVALUE% placeholder, which receives the encoded ID set in setValue.
            ID_Box &= "%IDVALUE%" _
                & "<INPUT" _
                & " TYPE=""hidden""" _
                & " NAME=""sID""" _
                & " VALUE=""%IDVALUE%"">" & vbCrLf

            ' The leading space lets the class be appended to an existing class list in the
            ' template.
            READONLY_Class = " read-only"

        End If

        setReplace_Value("%READONLY_CLASS%", READONLY_Class)
        setReplace_Value("%ID%", ID_Box)
    End Sub
#End Region


End Class
