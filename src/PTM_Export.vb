' Prepares the export page for the pattern master table. Mobile clients get an error page;
' otherwise the login role and organisation flags decide whether access is refused. The code then
' builds the list of columns to leave out of the export: it always starts with dUpdate and may
' gain PTM.lPatternMDRT and PTM.sPtnBunrui, depending on settings-file switches and organisation
' values. Finally the back link to the search page, the master title and the export title are set
' through the base class.
Imports BizCardWEB.clsCommon
Imports BizCardWEB.DBColumnNames
Imports BizCardWEB.ConfigKeys
Imports System.DirectoryServices

Public Class PTM_Export
    Inherits Export_PageBase
    Public Sub New()

    End Sub
    Public Overrides Sub result_initProc()
        ' Seed of ExclusionList; the New List below copies it, so the conditional Adds never touch
        ' this array.
        Dim exclusionDeta As String() = {"dUpdate"}
        '-------------------------------------
        '権限チェック
        '(複数の権限に対応させない場合)
        '-------------------------------------
        If isMobile() Then
            Call mobileError()
        Else
            Dim isNotAccess As Boolean = False

            Try
                ' ippan, shonin and dairiShinsei are always refused. kanri and dairiKanri
                ' pass only when the organisation's pattern flag is "1". Any role not listed here
                ' is allowed.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        isNotAccess = True
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                            'パターン図面フラグが1の時はOK
                            isNotAccess = True
                        End If
                    Case clsCommon.iCompetence.shonin
                        isNotAccess = True
                    Case clsCommon.iCompetence.dairiShinsei
                        isNotAccess = True
                End Select

            Catch ex As Exception
                ' A missing or non-numeric competence value makes Integer.Parse throw, so an
                ' unreadable role is treated as no access.
                isNotAccess = True

            End Try

            If isNotAccess Then Call notCompetenceError()

            '----------------------------------------

            ExclusionList = New List(Of String)(exclusionDeta)

            '今回の場合は表示　非表示の制御を行うため、クラスオブジェクトに追加後、設定値をもとに判定
            If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
                ' With PatternMDRT ON, the column stays in the export only for organisations whose
                ' Gaikin flag is "1" or "2"; any other value excludes it.
                Select Case dc_loginOGM(OGM.iGaikinFlg)
                    Case "1", "2"
                    Case Else
                        ExclusionList.Add(PTM.lPatternMDRT)
                End Select
            End If

            If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
                ' The bunrui column is dropped only when the organisation value is exactly "0";
                ' with the switch OFF it is never excluded here.
                If dc_loginOGM(OGM.lPtnBunrui) = "0" Then
                    ExclusionList.Add(PTM.sPtnBunrui)
                End If
            End If
            Call set_PageDataProc("PTM_Search.aspx", "", "%PTM_Master_Title%", "")

            Call setTitle("%PTM_Export_Title%")
        End If
    End Sub
    Public Overrides Sub setTableName()
        tableName = PTM.tableName
    End Sub


End Class
