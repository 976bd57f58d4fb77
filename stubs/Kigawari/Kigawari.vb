Imports System.IO

''' <summary>
''' Stand-in for Kigawari.exe, the period change program that Kigawari_Launch starts from the site root
''' as: Kigawari.exe "upload\ORGA.csv" "ORGA" "SYAINNO". The original program is not among the files.
''' This one applies the uploaded employee file (ADM rows, which Kigawari_Upload has checked) to the
''' organization's employees that exist: each row's non-empty columns other than the password and its
''' salt replace the stored ones. Rows of another organization or of an unknown employee are counted
''' as errors. It reports through the files Kigawari_Launch reads in the site root:
''' KIGAWARI_PROG_ORGA.log while it runs and, when it is done, "完了" with the counts;
''' KIGAWARI_ERR_ORGA.log if it stops.
''' </summary>
Module Kigawari

    Sub Main(args As String())
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Dim orgaID As String = args(1)
        Dim progLog As String = Path.Combine(root, "KIGAWARI_PROG_" & orgaID & ".log")
        Try
            clsSettingXML.ini()
            clsLog.init("Kigawari")
            File.WriteAllText(progLog, "期替わり処理を実行中です。")
            Dim csvFile As String = args(0).Replace("\", "/")
            Dim rows As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(Path.GetFileName(csvFile), Path.GetDirectoryName(csvFile) & "\")
            Dim conn As New clsDBConnection()
            Dim done As Integer = 0
            Dim failed As Integer = 0
            For Each row As Dictionary(Of String, String) In rows
                Dim employee As New clsDataTable(ADM.tableName, conn)
                If row.ContainsKey(ADM.sSyainNo) AndAlso row.ContainsKey(ADM.sOrgaID) AndAlso row(ADM.sOrgaID).ToLower = orgaID.ToLower Then
                    employee.DBSelect(employee.createWhere(New Dictionary(Of String, String) From {{ADM.sOrgaID, orgaID}, {ADM.sSyainNo, row(ADM.sSyainNo)}}))
                End If
                If employee.TableValue.Rows.Count = 0 Then
                    failed += 1
                    Continue For
                End If
                For Each col As String In row.Keys
                    If col <> ADM.sPassword AndAlso col <> ADM.salt AndAlso row(col) <> "" AndAlso employee.TableValue.Columns.Contains(col) Then
                        employee.TableValue.Rows(0)(col) = row(col)
                    End If
                Next
                If employee.DBUpdate() Then done += 1 Else failed += 1
            Next
            File.WriteAllText(progLog, "完了 処理件数：" & done & "件 エラー件数：" & failed & "件")
        Catch ex As Exception
            File.Delete(progLog)
            File.WriteAllText(Path.Combine(root, "KIGAWARI_ERR_" & orgaID & ".log"), "期替わり処理に失敗しました。" & ex.Message)
        End Try
    End Sub

End Module
