' Builds the SQL filter and sort order for a paged listing. createPageWhere reads the page's
' browser values through the instance indexer and passes them to clsDataTable.createWhere in two
' groups, then joins the results. createPageOrderBy returns a fixed column list. The registration,
' deletion and field checks in this class return True or an empty string without looking at their
' input, so every row given to them passes.
Partial Public Class DataCheck_SAPUser : Inherits DataCheck_base

    Protected Sub New()
    End Sub

    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Return True
    End Function

    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim where As String = ""

        ' dc_loginADM must be set by the web initialisation before this is called. If it is not,
        ' the error is logged and an empty string is returned.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim dcbPageHaisoData As New Dictionary(Of String, String)
            Dim dcbPageHaisoDataOrgaID As New Dictionary(Of String, String)
            ' Keys come from browserData, but their values are read through Me(key). The org id
            ' goes to its own group even when it is empty. Any other key with an empty value is
            ' dropped, so blank search fields add no condition.
            If Not IsNothing(browserData) Then
                For Each key In browserData.Keys
                    Select Case key
                        Case tblHaiso.sOrgaID
                            dcbPageHaisoDataOrgaID.Add(key, Me(key))
                        Case Else
                            If Not Me(key).Equals("") Then
                                dcbPageHaisoData.Add(key, Me(key))
                            End If
                    End Select
                Next
            End If

            Dim whereData As String = dbList.createWhere(dcbPageHaisoData, True, True, True, False)

            ' The org id clause is built with False as the first createWhere flag, unlike the
            ' other fields. It is joined with AND only when the first clause is non-empty. For
            ' example, if no other field is filled and the org id is A1, only the org id clause is
            ' returned.
            If dcbPageHaisoDataOrgaID.Count > 0 Then
                If Not whereData.Equals("") Then
                    whereData = whereData & " AND "
                End If
                whereData = whereData & dbList.createWhere(dcbPageHaisoDataOrgaID, False, True, True, False)
            End If

            where = whereData

            clsLog.Debug("createPageWhere = " & where, Nothing)
        End If

        Return where

    End Function

    Protected Function createWhere_ADMList(ByVal dbList As clsDataTable) As String
        Return ""
    End Function

    Protected Function createWhere_selectApply(ByVal dbList As clsDataTable) As String
        Return ""
    End Function

    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Return True
    End Function

    Private Function checkSyainNo(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Return True
    End Function

    Private Function checkPassword(ByVal checkStr As String, ByRef errmsg As String, bLoginADMEditMyself As Boolean) As Boolean
        Return True
    End Function

    Private Function checkName(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Return True
    End Function

    Private Function checkComptence(ByVal checkInt As String, ByRef errmsg As String) As Boolean
        Return True
    End Function

    Private Function checkReceveMail(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Return True

    End Function

    Private Function check_icomp(ByVal iComp As Integer, ByVal sSyainNo As String) As Boolean
        Return True
    End Function

    Private Function check_KanriID(ByVal checkStr As String, ByVal Competence As String) As String
        Return ""
    End Function

    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Rows always sort by sOrgaID, then sCorporateCode, then sSyainNo, whatever dblist holds.
        Const defaultOrderBy As String = "sOrgaID, sCorporateCode,sSyainNo"
        Return defaultOrderBy
    End Function

End Class
